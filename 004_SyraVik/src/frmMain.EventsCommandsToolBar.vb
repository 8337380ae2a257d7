' Handles the main form's teardown, its periodic CAN status tick, incoming chip messages, queued
' programming commands and the toolbar. On close, the form's flags and layout are written back to
' the XML settings document and the CAN hardware is shut down. A half-second-named timer shows
' traffic rates and bus errors, and tracks whether each node in the selected CRIS range is still
' heard from, using the TimeTick stamps that evCAN_MessInfo writes. A programming command is
' started in CommandMessageStart and runs 100 ms later in CommandMessageEnd. Settings are saved
' before a command overrides them and restored after it, with isBusy rejecting overlapping
' commands.
Imports System.Timers

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form



    '-----------------------------------------------------------
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The NND selector handlers are detached first, so the list and numeric controls cannot
        ' react while the form is being torn down.
        RemoveHandler ComboBox_NND.SelectedIndexChanged, AddressOf ComboBox_NND_SelectedIndexChanged
        RemoveHandler NumericUpDown_NND.ValueChanged, AddressOf NumericUpDown_NND_ValueChanged

        hwCAN.IsFinalized = True
        hwCAN.Dispose()

        Me.Visible = False : Me.Enabled = False

        bDispose = Me.Disposing

        ' Each cleanup stage has its own Try with an empty Catch, so a failure in one stage does
        ' not stop the later stages.
        Try
            Me.CheckListOBJ.Close()
            Me.CheckListOBJ.Dispose()
            Me.ControlOBJ.Dispose()
        Catch ex As Exception
        End Try

        Try
            ' Each Element is matched by its Name child, and the current flag or value is written
            ' into its first Value child. Names that are not listed are saved unchanged, and
            ' Active_login is always written back blank.
            For Each item As XElement In xdoc.Element("Table").Elements("Element")
                Select Case item.Element("Name").Value
                    Case "Debug" : item.Elements("Value").Value = isDebug
                    Case "AllSelect" : item.Elements("Value").Value = isAll
                    Case "GoBoot" : item.Elements("Value").Value = isGoBoot
                    Case "StartApp" : item.Elements("Value").Value = isStartApp
                    Case "Show" : item.Elements("Value").Value = bShow
                    Case "HeightListNND" : item.Elements("Value").Value = SplitContainer1.SplitterDistance
                    Case "CRIS" : item.Elements("Value").Value = g_XAF.CRIS
                    Case "Port" : item.Elements("Value").Value = PORT_NUM_CAN_SERVER
                    Case "CAN" : item.Elements("Value").Value = g_can
                    Case "Active_login" : item.Elements("Value").Value = ""
                End Select
            Next
            xdoc.Save(xdocfilename)
        Catch ex As Exception

        End Try

        Try
            evCAN.CauseEvent_Dispose()
        Catch ex As Exception

        End Try

        ' Peak CAN
        If m_fIsInitialized Then
            hwCAN.Shutdown()
            m_fIsInitialized = False
            hwCAN = Nothing
        End If

        Try
            ' Removes the temporary font file from the temp folder; a missing file or a locked
            ' file is ignored.
            System.IO.File.Delete(System.IO.Path.GetTempPath + "\nina.TTF")
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Releasing the mouse capture and sending a non-client left-button-down with a caption
    ''' hit-test lets the user drag the borderless window by its status strip.
    ''' </summary>
    Private Sub StatusStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusStrip1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HT_CAPTION, 0)
        End If
    End Sub

    Private Sub TimerHalfSEC_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerHalfSEC.Elapsed
        Static data(7) As Byte
        Static u_int8 As Integer = 0

        ' The counts since the last tick are doubled by the left shift, so 150 messages shown as
        ' Tx=300 /sec. The peaks below keep the raw, undoubled counts.
        Label_MessCount.Text = "Tx=" & CStr(mess_Tx << 1) & " Rx=" & CStr(mess_Rx << 1) & " /sec"
        If peak_Tx < mess_Tx Then peak_Tx = mess_Tx
        If peak_Rx < mess_Rx Then peak_Rx = mess_Rx

        Try
            Dim strErrCAN As String = ""

            Dim bErr As Byte = hwCAN.StatusCAN
            ' When bit 128 is set, only Bus Off is reported and bits 64 and 2 are not checked.
            If (bErr And 128) Then
                strErrCAN += vbCrLf + "CAN Bus Off"
            Else
                If (bErr And 64) Then strErrCAN += vbCrLf + "CAN Bus Error"
                If (bErr And 2) Then strErrCAN += vbCrLf + "CAN Lost Message(s)"
            End If

            ToolTip1.SetToolTip(Label_MessCount, "Maximum  Tx = " & CStr(peak_Tx << 1) & "   Rx=" & CStr(peak_Rx << 1) & "  /sec" _
                              & vbNewLine & "Ballance = " & CStr(hwCAN.MessBalance) & "   Lost mess. = " & CStr(hwCAN.MessLost) _
                              & vbNewLine & "Free Mbx Tx = " & CStr(hwCAN.TxMbxFree) & "   Rx =" & CStr(hwCAN.RxMbxFree) _
                              & vbNewLine & "CAN ERR Tx = " & CStr(hwCAN.TxErrCount) & "   Rx =" & CStr(hwCAN.RxErrCount) & strErrCAN)

            ' With no CRIS selected, or more than 1000 messages in the hardware balance, node
            ' tracking is skipped, but the Finally block still resets the counters and sends the
            ' heartbeat.
            If ComboBox_CRIS.SelectedIndex = -1 Then Exit Sub

            'BUSY IO
            If hwCAN.MessBalance > 1000 Then Exit Sub

            ' Node tracking starts only from the third tick that reaches this point. The counter
            ' is not reset in this method.
            cris_sec_view += 1
            If cris_sec_view < 3 Then
                Exit Sub
            End If

            Dim nCRIS As Byte = g_XAF.CRIS
            Dim nMIN As Byte = structCRIS_NND(nCRIS).min_NND
            Dim nMAX As Byte = structCRIS_NND(nCRIS).max_NND

            Dim ind As Byte
            ind = nMIN
            ' Every node from nMIN upward is first marked as not listed. The loop stops at
            ' _WARNING even when nMAX is higher.
            Do
                arrCAN(g_can).arrNND(ind).ListView = False
                If ind = _WARNING Then Exit Do
                ind += 1
            Loop While ind <= nMAX

            Dim i As Byte = 0
            ' Each list item's first two characters are read as a hex node number, so "1A ..."
            ' marks node 26 as listed. After this loop, ListView matches the current contents of
            ' the checked list.
            Do While Me.CheckedListBox_NND.Items.Count <> i
                ind = CByte("&H" & Microsoft.VisualBasic.Left(CStr(CheckedListBox_NND.Items.Item(i)), 2))
                arrCAN(g_can).arrNND(ind).ListView = True
                i += 1
            Loop

            ' Each node's age is measured from the TimeTick stamped by its last &H10000000
            ' message. Over 2 s clears TickOK and drops a listed node. Under 1 s counts another
            ' fresh tick. Between 1 and 2 s, TickOK is left unchanged.
            For ind = nMIN To nMAX
                Dim diff_span As TimeSpan = New TimeSpan(Now.Ticks - arrCAN(g_can).arrNND(ind).TimeTick)

                If (diff_span.TotalMilliseconds > 2000) Then
                    If arrCAN(g_can).arrNND(ind).ListView Then
                        If ind <> _WARNING Then
                            RemoveChip(ind)
                        End If
                    End If
                    arrCAN(g_can).arrNND(ind).TickOK = 0
                ElseIf (diff_span.TotalMilliseconds < 1000) Then
                    arrCAN(g_can).arrNND(ind).TickOK += 1

                    If arrCAN(g_can).arrNND(ind).ListView = False AndAlso
                        arrCAN(g_can).arrNND(ind).TickOK > 3 AndAlso
                        m_fIsInitialized Then

                        ' A node that is heard but not listed gets a zero-length request only
                        ' after more than three fresh ticks. For example, a node replying every
                        ' tick triggers the request on the fourth tick, and again on every tick
                        ' after that until it is listed.
                        hwCAN.SendCanMsg(g_can, set_ID(&H10000000, _ME, nCRIS), 128, 0, data)
                    End If
                End If
                If ind = _WARNING Then Exit For
            Next
            ' When autoload is enabled, the node structure is checked and the autocorrect timeout
            ' counter advances once per completed tick.
            If ENABLE_AUTOLOAD_APP Then
                check_structNND()
                autocorrect_timeout += 1
            End If
        Catch
        Finally
            ' The rate counters are reset here, whatever path was taken above, so each tick shows
            ' only the traffic since the previous tick.
            BusBusyView_Refresh()
            mess_Tx = 0
            mess_Rx = 0
            If hwCAN IsNot Nothing AndAlso hwCAN.isConnected Then
                u_int8 += 1
                ' The heartbeat goes out on every second tick only, when u_int8 is odd. It is a
                ' one-byte message whose byte is 255, and send errors are ignored.
                If (u_int8 And 1) = 1 Then
                    data(0) = 255
                    Try
                        hwCAN.SendCanMsg(g_can, set_ID(&H4000, 254, 15), 128, 1, data)
                    Catch
                    End Try
                End If
            End If
        End Try
    End Sub

    Private Sub EventDispose()
    End Sub

    Private Sub hwCAN_Hardware(ByVal _handle As Byte, ByVal _event As Integer)
        ' Events from any CAN handle other than the selected one are ignored. Codes 7 and 8 clear
        ' the node list, and code 6 does nothing.
        If _handle <> g_can Then Exit Sub

        Select Case _event
            Case 6
            Case 7
                CheckedListBox_NND.Items.Clear()
            Case 8
                CheckedListBox_NND.Items.Clear()
        End Select
    End Sub

    Private Sub evCAN_MessInfo(ByVal can As Byte, ByVal nnd As Byte, ByVal cris As Byte, ByVal id As Integer, ByRef data() As Byte)

        ' Dispatches on the message ID. Only the &H10000000 connect message refreshes TimeTick, so
        ' it is the sole message that keeps a node alive for the timer's 1 s and 2 s checks.
        Select Case id

            Case &H10000000
                Chip_Connect(can, nnd, cris, data)

                arrCAN(can).arrNND(nnd).TimeTick = CLng(Now.Ticks)

            Case &H10002000
                Chip_NameNND(can, nnd, cris, data)

            Case &H1000C000
                Chip_SysInfo(can, nnd, cris, data)

            Case &H10008000
                Chip_HwInfo(can, nnd, cris, data)
            Case &H10010000
                Chip_AppInfo(can, nnd, cris, data)
            Case &H10014000
                Chip_Visual(can, nnd, cris, data)
            Case &H10018000
                Chip_BootInfo(can, nnd, cris, data)
        End Select
    End Sub

    Private Sub hwCAN_Refresh()
        Request_NNDs()
    End Sub

    Private Sub EventNewNND(ByVal can As Byte, ByVal nnd As Byte, ByVal sender As Object)
        ' Nothing changes if the node is already current or the message came from the selected
        ' CAN. Otherwise the node is adopted only when it belongs to the current CRIS.
        If g_XAF.NND = nnd Then Exit Sub
        If g_can = can Then
        Else
            If find_CRIS(nnd) = g_XAF.CRIS Then
                g_XAF.NND = nnd
                NumericUpDown_NND.Value = nnd
            End If
        End If

    End Sub

    Private Sub EventRemoveNND(ByVal sender As Object, ByVal e As SyraVikEvents.EventsArgs)
        If e.CRIS = g_XAF.CRIS Then
            RemoveChip(e.NND)
        End If
    End Sub

    Private Sub EventStatusMessage(ByVal str As String)
        ' BeginInvoke queues the label update on the UI thread and returns without waiting, so it
        ' can be called from non-UI event sources.
        Me.BeginInvoke(New Delegate_StatusPanelLabel_Text(AddressOf StatusPanelLabel_Text), str)
    End Sub

    Private Sub EventPrintMessage()
        ' Uses whatever prnText holds when the call is made; the text itself is not passed in by
        ' the caller.
        Me.BeginInvoke(New Delegate_StatusPanelLabel_Text(AddressOf StatusPanelLabel_Text), prnText)
    End Sub

    Private Sub StatusPanelLabel_Text(ByVal str As String)
        Try : StatusPanelLabel.Text = str : Catch ex As Exception : End Try
    End Sub

    Private Sub EventRecordsetsRefresh()
    End Sub

    Private Sub CommandMessageTimer()
        ' With the form as SynchronizingObject, Elapsed runs on the UI thread, so
        ' CommandMessageEnd can touch controls directly.
        TimerCommand.SynchronizingObject = Me
        TimerCommand.Interval = 100
        TimerCommand.Start()
    End Sub

    Private Sub TimerCommand_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerCommand.Elapsed
        ' The timer is stopped on its first Elapsed, so each start produces exactly one delayed
        ' CommandMessageEnd.
        TimerCommand.Stop()
        CommandMessageEnd()
    End Sub

    Private Sub CommandMessageStart()
        ' A second command while one is running is rejected with a message. isBusy is cleared only
        ' at the end of CommandMessageEnd.
        If isBusy Then
            PrintMessage("App. is BYSY", "DarkRed", True)
            Exit Sub
        Else
            isBusy = True
        End If

        _command = command_X
        _arg = command_Y

        ' The current settings must be saved before the flags below are overridden, because
        ' RESTORE_Settings in CommandMessageEnd puts these saved values back.
        SAVE_Settings()
        isAll = True : isViewMess = False
        isGoBoot = True : isStartApp = False : isDebug = False

        SELECT_CRIS(find_CRIS(g_XAF.NND))
        SELECT_NND(g_XAF.NND)


        'не можна закоментувати бо це є режим таймериього візуального контролю за
        'processorBusy під час програмування
        CommandMessageTimer()
    End Sub
    Private Sub CommandMessageEnd()
        ' Repaints the form before a programming call, which may run for a long time on the UI
        ' thread.
        Me.Refresh()
        Select Case _command
            Case CommandMessage._APP_PRG_NND
                SMART_PRG_APP_NND(_arg, "")

            Case CommandMessage._APP_PRG_NND_W_START
                isStartApp = True
                SMART_PRG_APP_NND(_arg, "")

            Case CommandMessage._BOOT_PRG_NND
                ISP_PRG_BOOT_NND(_arg)

            Case CommandMessage._FLASH_SOCK_NND
                FLASH_PROG(sock_flash_path, True)

            Case CommandMessage._FLASH_SOCK_NND_W_START
                isStartApp = True
                FLASH_PROG(sock_flash_path, True)

            ' The CRIS-wide and boot-all commands are accepted but do nothing beyond the common
            ' restore below.
            Case CommandMessage._APP_PRG_CRIS

            Case CommandMessage._APP_PRG_CRIS_W_START

            Case CommandMessage._BOOT_PRG_ALL

            Case Else
                bShow = True
                StartForm_Visible(bShow)

                ' Unknown commands bring the form back into view and report both values in hex,
                ' e.g. command 255 with argument 16 prints "Bad Message: FF 10".
                PrintMessage("Bad Message: " & Hex(_command) & " " & Hex(_arg), "DarkRed", True) : Beep()
        End Select
        ' Restoring happens for every command, including unknown ones, before isBusy is cleared
        ' and CommandStop is raised.
        RESTORE_Settings()
        isBusy = False
        evCAN.CauseEvent_CommandStop()
    End Sub
    Private Sub CommandMessageStop()
        Me.Enabled = True
    End Sub

    Private Sub SAVE_Settings()
        ' can_busy stays set from here until RESTORE_Settings clears it, covering the whole
        ' command.
        can_busy = True

        With Me.AppSettings
            .CAN = g_can
            .NND = g_XAF.NND
            .CRIS = g_XAF.CRIS

            .HEX_file = g_HexFile
            .BOOT_file = g_BootFile
            .HASH_file = g_HashFile
            .FLASHUtil = g_FLASHUtil

            .All = isAll
            .ViewMess = isViewMess
            .GoBoot = isGoBoot
            .StartApp = isStartApp
            .Debug = isDebug
        End With
    End Sub

    Private Sub RESTORE_Settings()
        With Me.AppSettings
            isAll = .All
            isViewMess = .ViewMess
            isGoBoot = .GoBoot
            isStartApp = .StartApp
            isDebug = .Debug

            g_HexFile = .HEX_file
            g_BootFile = .BOOT_file
            g_HashFile = .HASH_file
            g_FLASHUtil = .FLASHUtil

            g_can = .CAN
            g_XAF.CRIS = .CRIS
            g_XAF.NND = .NND

            ' Reapplies the restored CRIS and NND selection to the UI, undoing the selection
            ' CommandMessageStart made for the command.
            SELECT_CRIS(.CRIS)
            SELECT_NND(.NND)
        End With
        can_busy = False
    End Sub

    Private Sub FLASH_PROG(ByVal _path As String, Optional ByVal _kill As Boolean = False)
        ' g_HexFile is replaced only for this call, and RESTORE_Settings later puts the saved file
        ' back. When _kill is set, the source file is deleted after programming.
        g_HexFile = _path
        SMART_PRG_APP_NND(g_XAF.NND, "FLASH INIT ...")

        If _kill Then Kill(_path)
    End Sub

    Private Sub btnClientBuffFree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClientBuffFree.CheckedChanged
        ' Works as a momentary button: a check frees the client buffer and unchecks the box. The
        ' second CheckedChanged event then sees Checked as False and does nothing.
        If DirectCast(sender, CheckBox).Checked Then
            clsSyraVikServer.ClientBuffFree(g_can)
            DirectCast(sender, CheckBox).Checked = False
        End If
    End Sub


#Region "TOOL BAR"
    Private Sub AddToolBar()
        ' The images must exist before buttons are created, because each button i takes image
        ' index i.
        toolBar1_BuildImageList()
        toolBar1.SuspendLayout()

        toolBar1.Appearance = ToolBarAppearance.Flat
        toolBar1.BorderStyle = System.Windows.Forms.BorderStyle.None

        toolBar1.ImageList = imageList1

        Dim intI As Integer
        For intI = 0 To keys_view - 1
            toolBar1.Buttons.Add(New ToolBarButton())
            toolBar1.Buttons(intI).ImageIndex = intI
        Next
        ' After the loop, intI equals keys_view, so only the last button becomes a toggle.
        toolBar1.Buttons(intI - 1).Style = ToolBarButtonStyle.ToggleButton
        toolBar1.Divider = False
        toolBar1.DropDownArrows = True
        toolBar1.ShowToolTips = True

        toolBar1.Size = New System.Drawing.Size(toolbar_width, BUTTON_SIZE)
        toolBar1.ButtonSize = New System.Drawing.Size(24, 24)
        toolBar1.Wrappable = False

        toolBar1.TabIndex = 0

        AddHandler toolBar1.MouseDown, AddressOf toolBar1_MouseDown
        AddHandler toolBar1.ButtonClick, AddressOf toolBar1_ButtonClicked

        ButtonKey_APP = AppName & "(" & DBName & ")"

        ' The tooltip texts double as command keys in toolBar1_ButtonClicked, so each text must
        ' match its Case label exactly as spelled there.
        toolBar1.Buttons(0).ToolTipText = "Open"
        toolBar1.Buttons(1).ToolTipText = "Save"
        toolBar1.Buttons(2).ToolTipText = "Options"
        toolBar1.Buttons(3).ToolTipText = "Chip"

        toolBar1.Buttons(ButtonIndex_APP).ToolTipText = ButtonKey_APP
        toolBar1.Buttons(ButtonIndex_APP).Tag = ButtonKey_APP

        toolBar1.Buttons(5).ToolTipText = "Olways On Top"


        Me.Controls.Add(toolBar1)
        toolBar1.ResumeLayout(False)
    End Sub

    Private Sub toolBar1_Invalidated()
    End Sub

    Private Sub toolBar1_BuildImageList()
        ' The first argument becomes a string key, while each image's index follows the order it
        ' was added: open, save, pref and chip are 0 to 3, the app icon is 4, top_off is 5 and
        ' top_on is 6.
        imageList1.Images.Add(0, New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.open.ico")))
        imageList1.Images.Add(1, New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.save.ico")))
        imageList1.Images.Add(2, New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.pref.ico")))
        imageList1.Images.Add(3, New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.chip.ico")))
        imageList1.Images.Add(4, ICO_APP)
        imageList1.Images.SetKeyName(4, ButtonKey_APP)
        imageList1.Images.Add(New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.top_off.ico")))
        imageList1.Images.Add(New Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.top_on.ico")))
    End Sub

    Private Sub toolBar1_ButtonDropDown(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
    End Sub

    Private Sub toolBar1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Reacts only to clicks between x = 92 and 114 pixels on the toolbar, and only to the
        ' right button.
        If e.X >= 92 And e.X <= 114 Then

            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                Case Windows.Forms.MouseButtons.Right
                    OpenFileDialog1.InitialDirectory = FOLDER_DB
                    OpenFileDialog1.Filter = "MDB files (*.ico)|*.ico"
                    OpenFileDialog1.FilterIndex = 2
                    OpenFileDialog1.RestoreDirectory = True

                    If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' After a file is chosen, the image list is rebuilt in the same order and
                        ' the app button is pointed back at index 4.
                        If Len(OpenFileDialog1.FileName) > 0 Then
                            imageList1.Images.Clear()
                            toolBar1_BuildImageList()
                            toolBar1.Buttons(ButtonIndex_APP).ImageIndex = 4
                            toolBar1.Refresh()
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub toolBar1_ButtonClicked(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        ' Buttons are identified by their tooltip text rather than their index.
        Select Case e.Button.ToolTipText
            Case "Open"
            Case "Save"
                TestProsedure()
            Case "Options"
            Case "Chip"
                MenuItem_DemoAddNND_Click(sender, e)
            Case ButtonKey_APP
                ' Dir returns an empty string when PATH_APP does not exist, so the application is
                ' launched only if the file is found. Disposing the Process object after Start
                ' does not end the launched program.
                If Len(Dir(PATH_APP, vbNormal)) <> 0 Then
                    Using proc As New System.Diagnostics.Process()
                        proc.SynchronizingObject = Me
                        proc.StartInfo.FileName = PATH_APP
                        proc.Start()
                    End Using
                End If
            Case "Olways On Top"
        End Select
    End Sub


#End Region

End Class
