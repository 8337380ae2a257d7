' Keeps the form's list of chips (nodes numbered NND within CRIS groups) in step with frames
' arriving on the CAN buses. Picking a CRIS rebuilds the NND selector for that group's range and
' sends a query on the bus. The Chip_* handlers store frame payloads in arrCAN(can).arrNND(nnd)
' and post list changes to the UI thread. Every list item begins with the node number as two hex
' digits, and most lookups parse that prefix back to a byte. Shared state lives in g_can,
' g_XAF.NND/CRIS and arrCAN. Two one-shot timers delay the object-list refresh and limit how often
' a manual list refresh can run.
Imports System.Threading
Imports System.Threading.Timer
Imports System.IO.File
Imports System.ComponentModel.Container
Imports System.Timers


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#End Region

#Region "TimerListOBJ"
    ''' <summary>
    ''' Stop then Start restarts the countdown, so a burst of calls gives a single Elapsed, one
    ''' interval after the last call. SynchronizingObject = Me raises Elapsed on the form's thread,
    ''' so the handler may touch controls.
    ''' </summary>
    Private Sub CheckListOBJ_Refresh()

        TimerListOBJ.Stop()
        TimerListOBJ.AutoReset = False
        TimerListOBJ.SynchronizingObject = Me
        TimerListOBJ.Interval = TIME_LISTOBJ_REFRESH
        TimerListOBJ.Start()

    End Sub
    Private Sub TimerListOBJ_Elapsed _
               (ByVal sender As Object, ByVal e As ElapsedEventArgs) _
               Handles TimerListOBJ.Elapsed

        ' Runs only when the list has items and a selection. It reloads the object list for the
        ' current NND and, if that node reports objects, sends a one-byte frame. Any exception is
        ' swallowed.
        Try
            If ((CheckedListBox_NND.Items.Count = 0)) Then Exit Try
            If (CheckedListBox_NND.SelectedIndex <> -1) Then
                CheckListOBJ.Initialize(g_can, arrCAN(g_can).arrNND(g_XAF.NND), ControlOBJ, ControlOBJ2, ControlOBJ3)
                If (arrCAN(g_can).arrNND(g_XAF.NND).OBJs > 0) Then
                    ' The buffer holds eight bytes, but the length argument of 1 sends only
                    ' data(0).
                    Dim data(7) As Byte
                    data(0) = _WARNING
                    hwCAN.SendCanMsg(g_can, g_id_obj(&H10200000, g_XAF.NND, _ME, 0), 128, 1, data)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Assigning SelectedIndex raises ComboBox_CRIS_SelectedIndexChanged when the index actually
    ''' changes, which rebuilds the NND list and range.
    ''' </summary>
    Private Sub SELECT_CRIS(ByVal _cris As Byte)
        cris_sec_view = 0
        g_XAF.CRIS = _cris
        ComboBox_CRIS.SelectedIndex = _cris
        ComboBox_CRIS.Refresh()
    End Sub

    Private Sub SELECT_NND(ByVal _nnd As Byte)
        g_XAF.NND = _nnd
        ' The group is switched first so the up-down takes that group's Minimum/Maximum before
        ' Value is set. NumericUpDown throws when Value falls outside its range.
        If (find_CRIS(g_XAF.NND) <> g_XAF.CRIS) Then SELECT_CRIS(find_CRIS(g_XAF.NND))
        NumericUpDown_NND.Value = g_XAF.NND
    End Sub

    Private Sub Request_NNDs()

        ' With no group selected there is nothing to query.
        If (ComboBox_CRIS.SelectedIndex = -1) Then Exit Sub

        ' All zero; sent with length 0, so only the identifier carries information.
        Dim data(7) As Byte

        g_XAF.CRIS = ComboBox_CRIS.SelectedIndex
        ' NND holds _WARNING only while the query is sent. Afterwards it falls back to the lowest
        ' number in the group's range.
        g_XAF.NND = _WARNING

        If m_fIsInitialized Then
            hwCAN.SendCanMsg(g_can, set_ID(&H10000000, _ME, g_XAF.CRIS), 128, 0, data)
        End If
        g_XAF.NND = NumericUpDown_NND.Minimum

    End Sub

    ''' <summary>
    ''' Clears the selection, then scans items by their hex prefix; for example, "A3 - ..." parses
    ''' to &amp;HA3 = 163. A match selects that item and schedules an object refresh. The up-down is
    ''' set in every case, and a changed value raises NumericUpDown_NND_ValueChanged.
    ''' </summary>
    Private Function SelectChip(ByVal _nnd As Byte) As Boolean

        CheckedListBox_NND.SelectedItem = Nothing

        Dim i As Byte = 0
        While (CheckedListBox_NND.Items.Count <> i)
            ' CByte throws unless the first two characters are hex digits. Items added by
            ' Chip_Connect_OK always start that way.
            If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(i), 2)) = _nnd) Then
                CheckedListBox_NND.SelectedIndex = i
                CheckListOBJ_Refresh()
                Exit While
            End If
            i += 1
        End While

        NumericUpDown_NND.Value = _nnd

    End Function

    ''' <summary>
    ''' enable_update_tooltip is cleared by the double-click refresh, so a manual rebuild skips the
    ''' MCU reset and the tooltip update.
    ''' </summary>
    Private Sub ComboBox_CRIS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_CRIS.SelectedIndexChanged
        cmbcris_selectedindexchanged()
        If enable_update_tooltip Then
            Reset_TSCB_MCU()
            Update_ToolTipCRIS()
        End If
    End Sub
    ''' <summary>
    ''' Empties the node list and disables the MCU group before anything else. With no group
    ''' selected, the form stays in that empty state.
    ''' </summary>
    Private Sub cmbcris_selectedindexchanged()

        CheckedListBox_NND.Items.Clear()
        CheckedListBox_NND.Refresh()
        GroupBox_MCU.Enabled = False

        If Not (ComboBox_CRIS.SelectedIndex = -1) Then

            ' Minimum is set before Maximum. NumericUpDown raises the other bound when they cross,
            ' so Maximum ends up at or above Minimum.
            NumericUpDown_NND.Minimum = structCRIS_NND(ComboBox_CRIS.SelectedIndex).min_NND
            NumericUpDown_NND.Maximum = structCRIS_NND(ComboBox_CRIS.SelectedIndex).max_NND
            g_BootFile = structCRIS_NND(ComboBox_CRIS.SelectedIndex).HexFile

            ToolTip1.SetToolTip(Button_PrgProg, g_HexFile)

            ' A current NND that doesn't belong to the new group is replaced by the group's
            ' minimum.
            If (find_CRIS(g_XAF.NND) <> ComboBox_CRIS.SelectedIndex) Then
                g_XAF.NND = NumericUpDown_NND.Minimum
                NumericUpDown_NND.Text = byteHEX(NumericUpDown_NND.Minimum)
            End If

            Dim i As Integer = 0
            While ComboBox_NND.Items.Count <> 0
                ComboBox_NND.Items.RemoveAt(0)
            End While

            ' Fills the combo with every number from Minimum to Maximum inclusive, and clears each
            ' cached SerialStr. For example, Minimum &HA0 and Maximum &HA2 give "A0", "A1", "A2".
            ' Do...Loop Until runs the body at least once.
            i = NumericUpDown_NND.Minimum
            Do
                arrCAN(g_can).arrNND(i).SerialStr = Nothing
                ComboBox_NND.Items.Add(Strings.Right("0" & Hex(i), 2))
                i += 1
            Loop Until (i = NumericUpDown_NND.Maximum + 1)

            ' Selecting index 0 raises ComboBox_NND_SelectedIndexChanged, which sets the up-down
            ' to the first number.
            ComboBox_NND.SelectedIndex = 0
            NumericUpDown_NND.Text = ComboBox_NND.SelectedIndex

            NumericUpDown_NND.Enabled = True

            ' Runs after the range is set, so Request_NNDs resets NND to the new group's minimum.
            Request_NNDs()

            NewChipMode(ChipMode.none)

        End If

    End Sub

    Private Sub NumericUpDown_NND_ValueChanged _
               (ByVal sender As Object, ByVal e As System.EventArgs) _
               Handles NumericUpDown_NND.ValueChanged
        ' The ItemCheck-style detach below keeps ComboBox_NND_SelectedIndexChanged from writing
        ' back into the up-down while the combo text is updated, which would loop between the two
        ' controls.
        g_XAF.NND = NumericUpDown_NND.Value
        NumericUpDown_NND.Value = g_XAF.NND
        RemoveHandler ComboBox_NND.SelectedIndexChanged, AddressOf ComboBox_NND_SelectedIndexChanged
        ComboBox_NND.Text = Hex(NumericUpDown_NND.Value)
        AddHandler ComboBox_NND.SelectedIndexChanged, AddressOf ComboBox_NND_SelectedIndexChanged

        ' Other listeners learn of the new node through evCAN, which also receives the control
        ' that caused the change.
        evCAN.CauseEvent_evNewNND(g_can, g_XAF.NND, sender)

        ' Chip mode falls back to none and the object list is cleared. A node already listed then
        ' becomes selected, with mode Smart if its box is checked and User otherwise. An unlisted
        ' node stays at none.
        CheckedListBox_NND.SelectedItem = Nothing

        NewChipMode(ChipMode.none)
        CheckListOBJ.Clear()

        Dim i As Integer
        For i = 0 To CheckedListBox_NND.Items.Count - 1
            If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(i), 2)) = g_XAF.NND) Then
                CheckedListBox_NND.SelectedIndex = i
                CheckListOBJ_Refresh()

                If CheckedListBox_NND.GetItemChecked(i) Then
                    NewChipMode(ChipMode.Smart)
                Else
                    NewChipMode(ChipMode.User)
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Attached with AddHandler rather than Handles, so NumericUpDown_NND_ValueChanged can detach
    ''' it.
    ''' </summary>
    Private Sub ComboBox_NND_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ComboBox_NND.SelectedIndex = -1 Then Exit Sub     ' Mono raises it with no item when the list is emptied
        NumericUpDown_NND.Value = CByte("&h" & ComboBox_NND.Text)
    End Sub


#Region "init_work_files"
    ''' <summary>
    ''' The boot path defaults to the group's file and the other paths to "". Any exception, from
    ''' the group lookup or from the XML, leaves the paths as far as they got and the tooltips
    ''' unchanged.
    ''' </summary>
    Private Sub InitWorkFiles()
        Try
            g_BootFile = structCRIS_NND(ComboBox_CRIS.SelectedIndex).HexFile
            g_HexFile = ""
            g_HashFile = ""
            g_FLASHUtil = ""
            ' Takes the first element whose NND_Number equals the current NND; VB converts between
            ' the text value and the number for the comparison. A missing child element yields
            ' Nothing, which is turned into "".
            For Each _CU In xdocDB.<Table>.<NND>.<Element>
                If (_CU.<NND_Number>.Value = g_XAF.NND) Then
                    g_HexFile = _CU.<NND_PathAPP>.Value
                    If (g_HexFile Is Nothing) Then g_HexFile = ""
                    g_BootFile = _CU.<NND_PathBOOT>.Value
                    If (g_BootFile Is Nothing) Then g_BootFile = ""
                    g_HashFile = _CU.<NND_PathHASH>.Value
                    If (g_HashFile Is Nothing) Then g_HashFile = ""
                    g_FLASHUtil = _CU.<NND_FLASHUtil>.Value
                    If (g_FLASHUtil Is Nothing) Then g_FLASHUtil = ""
                    Exit For
                End If
            Next

            ' A configured flash utility replaces the hex path on the program button and blanks
            ' the boot tooltip.
            If (g_FLASHUtil <> "") Then
                ToolTip1.SetToolTip(Button_PrgProg, g_FLASHUtil)
                ToolTip1.SetToolTip(Button_PrgBoot, "")
            Else
                ToolTip1.SetToolTip(Button_PrgProg, g_HexFile)
                ToolTip1.SetToolTip(Button_PrgBoot, g_BootFile)
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Chip_Connect"
    ''' <summary>
    ''' Fills the node record from an 8-byte payload. The first four bytes, as hex text, are
    ''' compared with a fixed tag. A match stores bytes 4 and 5 as idAPP/idModel; otherwise that
    ''' text becomes SerialStr and bytes 4 and 5 become idManuf/idMCU.
    ''' </summary>
    Private Sub Chip_Connect(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _data As Byte())
        arrCAN(_can).arrNND(_nnd).NND = _nnd
        Dim chip_type As String

        chip_type = byteHEX(_data(0)) & byteHEX(_data(1)) & byteHEX(_data(2)) & byteHEX(_data(3))
        If (chip_type = "41505020") Then
            arrCAN(_can).arrNND(_nnd).idAPP = _data(4)
            arrCAN(_can).arrNND(_nnd).idModel = _data(5)
        Else
            arrCAN(_can).arrNND(_nnd).SerialStr = chip_type
            arrCAN(_can).arrNND(_nnd).idManuf = _data(4)
            arrCAN(_can).arrNND(_nnd).idMCU = _data(5)
        End If

        ' Bytes 6 and 7 are kept only when byte 7 is nonzero, so a zero there leaves the previous
        ' OBJs/OBJmodel in place.
        If Not (_data(7) = 0) Then
            arrCAN(_can).arrNND(_nnd).OBJs = _data(6)
            arrCAN(_can).arrNND(_nnd).OBJmodel = _data(7)
        End If

        ' BeginInvoke queues the list update on the list's thread without waiting. Only frames for
        ' the shown bus and group are posted.
        If (_can = g_can) AndAlso (_cris = g_XAF.CRIS) Then _
            CheckedListBox_NND.BeginInvoke(New Chip_Connect_SAFE(AddressOf Chip_Connect_OK), _can, _nnd, _cris)

    End Sub
    ''' <summary>
    ''' Bus and group are checked again because either may change between posting and running.
    ''' bDispose stops work once the form is going away.
    ''' </summary>
    Private Sub Chip_Connect_OK _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte)
        If Not (bDispose) Then

            If (_can = g_can) Then
                If (_cris = g_XAF.CRIS) Then

                Dim new_sn As Boolean = True
                Dim j As Byte = 0
                While (CheckedListBox_NND.Items.Count <> j)
                    If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(j), 2)) = _nnd) Then
                        new_sn = False
                        Exit While
                    End If
                    j += 1
                End While

                ' A new node is labelled from the database's NND_Mark when an entry exists, else
                ' from SerialStr. Its check box follows NND_Filter, and a node without an entry
                ' stays Indeterminate with Filter_NND Nothing.
                If new_sn Then

                    Dim str As String = arrCAN(_can).arrNND(_nnd).SerialStr
                    Dim _incAPP As CheckState = CheckState.Indeterminate
                    arrCAN(_can).arrNND(_nnd).Filter_NND = Nothing

                    For Each _CU In xdocDB.<Table>.<NND>.<Element>
                        If (_CU.<NND_Number>.Value = _nnd) Then
                            str = _CU.<NND_Mark>.Value
                            If CBool(_CU.<NND_Filter>.Value) Then
                                _incAPP = CheckState.Checked
                                arrCAN(_can).arrNND(_nnd).Filter_NND = True
                            Else
                                _incAPP = CheckState.Unchecked
                                arrCAN(_can).arrNND(_nnd).Filter_NND = False
                            End If
                            Exit For : End If
                    Next

                    ' Hex gives upper-case digits with no padding, so the leading "0" keeps the
                    ' prefix at two characters. For example, 10 becomes "0A - mark".
                    str = Strings.Right("0" & Hex(_nnd), 2) & " - " & str


                    ' ItemCheck is detached so the initial check state doesn't run the user's
                    ' check handler.
                    RemoveHandler CheckedListBox_NND.ItemCheck, AddressOf CheckedListBox_NND_ItemCheck
                    CheckedListBox_NND.Items.Add(str, _incAPP)
                    ' Setting Sorted re-sorts the items. With a fixed two-digit hex prefix, text
                    ' order equals node-number order.
                    CheckedListBox_NND.Sorted = True
                    AddHandler CheckedListBox_NND.ItemCheck, AddressOf CheckedListBox_NND_ItemCheck

                    Label_DeviceCounter.Text = "- " & CheckedListBox_NND.Items.Count
                    ' The last node to announce itself becomes the current NND.
                    g_XAF.NND = _nnd
                Else
                    Try
                        ' A node already listed only refreshes or clears the object list, and only
                        ' when it is the selected one.
                        If (CheckedListBox_NND.SelectedIndex <> -1) Then
                            If (CByte("&H" & Strings.Left(CheckedListBox_NND.SelectedItem, 2)) = _nnd) Then
                                If arrCAN(_can).arrNND(_nnd).OBJs = 0 Then
                                    CheckListOBJ.Clear()
                                Else
                                    CheckListOBJ_Refresh()
                                End If
                            End If
                        Else
                            CheckListOBJ.Clear()
                        End If
                    Catch ex As Exception
                    End Try
                End If

                End If
            End If
        End If

    End Sub
#End Region

#Region "Chip_NameNND"
    ''' <summary>
    ''' Builds the 8-character name from the payload; a failure is swallowed and leaves the old
    ''' Name. The steps after that run only for the shown group.
    ''' </summary>
    Private Sub Chip_NameNND _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())

        Try
            arrCAN(_can).arrNND(_nnd).Name = Chr(_data(0)) & Chr(_data(1)) & _
                                             Chr(_data(2)) & Chr(_data(3)) & _
                                             Chr(_data(4)) & Chr(_data(5)) & _
                                             Chr(_data(6)) & Chr(_data(7))
        Catch ex As Exception
        End Try
        arrCAN(_can).arrNND(_nnd).virtual = False
        If (_cris = g_XAF.CRIS) Then

            ' When keepBootAllNND is set, every named node is sent a one-byte frame.
            If (keepBootAllNND) Then
                Dim id As Integer, data(7) As Byte
                id = g_id_obj(&H400000, _nnd, _ME, _OK)
                data(0) = _WARNING
                hwCAN.SendCanMsg(_can, id, 128, 1, data)
            End If

            ' Names starting "BOOT " get a dash placeholder for AppInfo, which Chip_NameNND_OK
            ' later shows as "----".
            If (Strings.Left(arrCAN(_can).arrNND(_nnd).Name, 5) = "BOOT ") Then
                arrCAN(_can).arrNND(_nnd).AppInfo = "--------"
            End If

            CheckedListBox_NND.BeginInvoke(New Chip_NameNND_SAFE(AddressOf Chip_NameNND_OK), _can, _nnd)

            If (ENABLE_AUTOLOAD_APP) Then
                ' Only nodes &HA0 to &HBF are checked, and only while not booting and once
                ' autocorrect_timeout exceeds 3. For example, node &HA5 gives "A5"; a name ending
                ' in "A7" doesn't match, so the node is recorded in not_correct_nnd.NND.
                If (((_nnd >= &HA0) And (_nnd <= &HBF)) AndAlso ((Not not_correct_nnd.isBooting) And (autocorrect_timeout > 3))) Then
                    If (Convert.ToString(_nnd, 16).ToUpper() <> Strings.Right(arrCAN(_can).arrNND(_nnd).Name, 2)) Then
                        not_correct_nnd.NND = _nnd
                    End If
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the matching item as "A5 - name", a tab, then the first four characters of AppInfo.
    ''' </summary>
    Private Sub Chip_NameNND_OK _
               (ByVal _can As Byte, ByVal _nnd As Byte)
        If Not (bDispose) Then

            Dim i As Byte = 0
            While (CheckedListBox_NND.Items.Count <> i)
                If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(i), 2)) = _nnd) Then

                    Dim _nnd_namenndreboot As String
                    _nnd_namenndreboot = Strings.Right("0" & Hex(_nnd), 2) & " - " & _
                                         arrCAN(_can).arrNND(_nnd).Name
                    CheckedListBox_NND.Items(i) = _nnd_namenndreboot & vbTab & _
                        Strings.Left(arrCAN(_can).arrNND(_nnd).AppInfo, 4)
                    Exit While
                End If
                i += 1
            End While

        End If
    End Sub
#End Region

#Region "Chip_SysInfo"
    ''' <summary>
    ''' Two big-endian 16-bit values. For example, bytes &amp;H01 and &amp;H2C give 1*256 + 44 =
    ''' 300.
    ''' </summary>
    Private Sub Chip_SysInfo _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())

        arrCAN(_can).arrNND(_nnd).ClkSYS = CInt(_data(0)) * 256 + CInt(_data(1))
        arrCAN(_can).arrNND(_nnd).ClkOBJ = CInt(_data(2)) * 256 + CInt(_data(3))

    End Sub
    ''' <summary>
    ''' Stores the two bit widths exactly as received.
    ''' </summary>
    Private Sub Chip_HwInfo _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())

        arrCAN(_can).arrNND(_nnd).ADC_bit = _data(0)
        arrCAN(_can).arrNND(_nnd).DAC_bit = _data(1)

    End Sub
#End Region

    ''' <summary>
    ''' Each of the eight bytes becomes one character through Chr.
    ''' </summary>
    Private Sub Chip_AppInfo _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())
        arrCAN(_can).arrNND(_nnd).AppInfo = Chr(_data(0)) & Chr(_data(1)) & _
                                            Chr(_data(2)) & Chr(_data(3)) & _
                                            Chr(_data(4)) & Chr(_data(5)) & _
                                            Chr(_data(6)) & Chr(_data(7))
    End Sub

    ''' <summary>
    ''' Only byte 0 is used.
    ''' </summary>
    Private Sub Chip_Visual _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())
        arrCAN(_can).arrNND(_nnd).CharSet = _data(0)
    End Sub

#Region "Chip_BootInfo"
    ''' <summary>
    ''' Every byte goes through charBootInfo. Bytes 4 to 7 are also split out: type, code, and a
    ''' two-character revision.
    ''' </summary>
    Private Sub Chip_BootInfo _
               (ByVal _can As Byte, ByVal _nnd As Byte, _
                ByVal _cris As Byte, ByVal _data As Byte())

        arrCAN(_can).arrNND(_nnd).BootInfo = charBootInfo(_data(0)) & charBootInfo(_data(1)) & _
                                             charBootInfo(_data(2)) & charBootInfo(_data(3)) & _
                                             charBootInfo(_data(4)) & charBootInfo(_data(5)) & _
                                             charBootInfo(_data(6)) & charBootInfo(_data(7))

        arrCAN(_can).arrNND(_nnd).PCB_Type = charBootInfo(_data(4))

        arrCAN(_can).arrNND(_nnd).PCB_Code = charBootInfo(_data(5))

        arrCAN(_can).arrNND(_nnd).PCB_Rev = charBootInfo(_data(6)) & charBootInfo(_data(7))


    End Sub
#End Region

#Region "Chip_Alarm"
    ''' <summary>
    ''' Byte 0 selects the alarm kind, and any other value is ignored. For kind 2, byte 1 carries
    ''' the hardware status, and Hex prints it without padding (&amp;H0F prints "F").
    ''' </summary>
    Private Sub Chip_Alarm _
               (ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _alarm As Byte())

        Select Case (_alarm(0))
                ' segnale di disconnessione
            Case 1 : Chip_Disconnect(_can, _nnd, _cris)

                ' comunicazione con errore sull'HW
            Case 2
                If (_alarm(1) = _OK) Then
                    PrintMessage(byteHEX(_nnd) & " - HARDWARE OK", "Black", True)
                Else
                    PrintMessage(byteHEX(_nnd) & " - HW Error #0x" & Hex(_alarm(1)), "Red", True)
                End If

                ' Heart Beat
            Case 255 : arrCAN(_can).arrNND(_nnd).TimeTick = Now.Ticks


        End Select

    End Sub
#End Region

#Region "Chip_Disconnect"
    ''' <summary>
    ''' When called off the UI thread, it re-runs itself through a synchronous Invoke, using the
    ''' delegate type that Chip_Connect_OK also uses because the signatures match.
    ''' </summary>
    Private Sub Chip_Disconnect(ByVal _can As Byte, _
                                ByVal _nnd As Byte, ByVal _cris As Byte)
        Dim i As Byte

        ' The search and the removal both run on the UI thread, so the list cannot change between
        ' them.
        If CheckedListBox_NND.InvokeRequired Then
            If Not (bDispose) Then Me.Invoke(New Chip_Connect_SAFE(AddressOf Chip_Disconnect), _can, _nnd, _cris)
            Exit Sub
        End If

        ' Only the shown group's list holds this node, so other groups are ignored.
        If (_cris <> g_XAF.CRIS) Then Exit Sub

        i = 0
        Do While (Not CheckedListBox_NND.Items.Count = i)
            If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(i), 2)) = _nnd) Then
                RemoveChip(_nnd)
                arrCAN(g_can).arrNND(_nnd).SerialStr = Nothing
                Exit Do
            End If
            i += 1
        Loop

    End Sub
    ''' <summary>
    ''' Rescans for the index itself, clears the cached serial, and removes the item. Nothing is
    ''' assigned to the result, so the Boolean comes back False.
    ''' </summary>
    Private Function RemoveChip(ByVal _nnd As Byte) As Boolean

        Dim i As Integer
        For i = 0 To CheckedListBox_NND.Items.Count - 1
            If (CByte("&H" & Strings.Left(CheckedListBox_NND.Items(i), 2)) = _nnd) Then
                arrCAN(g_can).arrNND(_nnd).SerialStr = Nothing
                CheckedListBox_NND_Remove(i)
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Marshals through Invoke when needed. Removing shifts later indices down by one, and the
    ''' selection is cleared afterwards.
    ''' </summary>
    Private Sub CheckedListBox_NND_Remove(ByVal _index As Integer)
        If Not (bDispose) Then
            If CheckedListBox_NND.InvokeRequired Then
                Dim d As New CheckedListBox_NND_Remove_SAFE(AddressOf CheckedListBox_NND_Remove)
                Me.Invoke(d, New Object() {(_index)})
            Else
                CheckedListBox_NND.Items.RemoveAt(_index)
                CheckedListBox_NND.Sorted = True
                CheckedListBox_NND.SelectedItem = Nothing

            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Mode events for any node other than the one shown in the up-down leave the label alone.
    ''' CByte throws above 255.
    ''' </summary>
    Private Sub EventNewChipMode(ByVal _mode As ChipMode)
        If (g_XAF.NND = CByte(NumericUpDown_NND.Value)) Then
            Label_ChipMode.Text = _mode.ToString
        End If
    End Sub


#Region "TimerListNND"
    ''' <summary>
    ''' Arms a one-shot timer. Until it fires, RefreshNND stays False, so manual rebuilds happen at
    ''' most once per TIME_LISTNND_REFRESH.
    ''' </summary>
    Private Sub CheckListNND_Refresh_Block()

        TimerListNND.Stop()
        TimerListNND.AutoReset = False
        TimerListNND.SynchronizingObject = Me
        TimerListNND.Interval = TIME_LISTNND_REFRESH
        TimerListNND.Start()

    End Sub
    Private Sub TimerListNND_Elapsed _
               (ByVal sender As Object, ByVal e As ElapsedEventArgs) _
               Handles TimerListNND.Elapsed

        RefreshNND = True

    End Sub
    ''' <summary>
    ''' A double-click with nothing selected rebuilds the list, if the timer allows, with tooltip
    ''' updates suppressed. With a selection, it opens the properties window unless valid_check is
    ''' set.
    ''' </summary>
    Private Sub CheckedListBox_NND_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles CheckedListBox_NND.DoubleClick

        If (CheckedListBox_NND.SelectedIndex = -1) Then

            If (RefreshNND) Then

                RefreshNND = False

                CheckListNND_Refresh_Block()

                enable_update_tooltip = False
                ComboBox_CRIS_SelectedIndexChanged(sender, e)
                enable_update_tooltip = True

            End If

        Else

            If Not valid_check Then
                ContecstNND_Properties(sender, e)
                Exit Sub
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Adds a single "Properties ..." entry that runs the same routine as the double-click.
    ''' </summary>
    Private Sub InitContextMenu_NND()

        ContextMenu_NND.MenuItems.Add _
            (New MenuItem("Properties ...", _
                          New EventHandler(AddressOf ContecstNND_Properties)))

    End Sub
    ''' <summary>
    ''' Uses the up-down's node, not the list selection. A window opens only when arrNNDopen holds 0
    ''' for that bus and node.
    ''' </summary>
    Private Sub ContecstNND_Properties _
               (ByVal sender As Object, ByVal e As EventArgs)
        Dim _nnd As Byte = NumericUpDown_NND.Value
        If arrNNDopen(CByte(ComboBox_SelCAN.Text), _nnd) = 0 Then
            Dim frmNND_N As New frmNND(ComboBox_SelCAN.Text, _nnd, find_CRIS(_nnd), -1)
            frmNND_N.Show()
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected filter value in hex in a message box.
    ''' </summary>
    Private Sub ComboBox_FiltrMess_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_FiltrMess.SelectedIndexChanged
        MsgBox(Hex(ComboBox_FiltrMess.SelectedItem))
    End Sub

End Class
