' Sets up and tears down the window for one node, picked by mCAN and mNND, on one CAN channel. The
' Load handler does three things: it subscribes the form to CAN and boot events, it lays out every
' tab from the form size, and it decides which tabs survive from the XML database, bootINFO and
' mTAB. Closing undoes the subscriptions and frees the object list. While the form is open,
' arrNNDopen(mCAN, mNND) holds the list's message handle. A one-shot timer sends a single
' object-status message to the node. Every event handler ignores events for any other channel or
' node.
Imports System.ComponentModel
Imports System.Threading
Imports System.Timers
Imports System.Xml.Linq
Imports Newtonsoft.Json

Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

#Region "Variable"

#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Reads mCAN, mNND, mTAB, bootINFO and xdocDB, so these must be set before the form loads.
    ''' Layout goes top-down: each control's position is taken from controls already placed.
    ''' </summary>
    Private Sub frmNND_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Width = 398
        ' The client area gets a fixed 340 pixels plus the status strip's own height, so the strip
        ' does not take space from the tabs.
        Height = 240 + 100 + StatusStrip_NND.Height
        '
        AddHandler hwCAN.eventCANhardware, AddressOf evCAN_Hardware
        AddHandler evCAN.evSyraVik_Alarm, AddressOf Chip_Alarm
        AddHandler evCAN.evDispose, AddressOf frmDispose
        AddHandler evCAN.evNewNND, AddressOf EventNewNND
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        '@@BOOT
        AddHandler modBoot.evBoot_Start, AddressOf nndBoot_StartBoot
        AddHandler modBoot.evBoot_Progress, AddressOf nndBoot_Progress
        AddHandler modBoot.evBoot_Finish, AddressOf nndBoot_Finish
        AddHandler modBoot.evBoot_Message, AddressOf nndBoot_Message
        '
        Config_ConnectDB()
        '
        'Control StatusStrip_NND
        StatusStrip_NND.Items.AddRange(New ToolStripItem() {ToolStripProgressBar_NND, ToolStripStatusLabel_NND})
        ToolStripProgressBar_NND.Visible = False
        ToolStripStatusLabel_NND.Visible = True
        '
        For Each nextTab As TabPage In TabControl_NND.TabPages
            nextTab.UseVisualStyleBackColor = False
        Next
        '
        TabControl_NND.Left = 0
        TabControl_NND.Top = 0
        ' The tab control fills the client area, less two frame borders and the status strip.
        TabControl_NND.Width = ClientSize.Width - border_frame_w * 2
        TabControl_NND.Height = ClientSize.Height - border_frame_w * 2 - StatusStrip_NND.Height
        'TabPage MCU
        GroupBox_MCU.Top = border
        GroupBox_MCU.Left = border
        GroupBox_MCU.Width = TabControl_NND.ClientSize.Width - border_frame_w - border * 4
        ' MCU group takes half the usable page height. For example, height 300, ItemSize.Height
        ' 20, border_frame_w 4 and border 4 give (300-20-4-16)/2 = 130.
        GroupBox_MCU.Height = CInt((TabControl_NND.Height - TabControl_NND.ItemSize.Height - border_frame_w - border * 4) / 2)
        'SelectMSU
        ComboBox_SelectMSU.Visible = False
        'Serial
        Text_NND_Serial.Text = arrCAN(mCAN).arrNND(mNND).SerialStr
        ' A node flagged Virtual, or one with serial "00000000", is marked virtual both in its
        ' array entry and in virtualNND. Later, virtualNND stops the switch to the second tab, and
        ' Virtual stops the request sent at the end of Load.
        If arrCAN(mCAN).arrNND(mNND).Virtual Or arrCAN(mCAN).arrNND(mNND).SerialStr = "00000000" Then
            arrCAN(mCAN).arrNND(mNND).Virtual = True
            virtualNND = True
        End If
        '
        Call ViewGroup_MCU()
        'TabPage_NND
        GroupBox_NND.Top = GroupBox_MCU.Top + GroupBox_MCU.Height
        GroupBox_NND.Left = GroupBox_MCU.Left
        GroupBox_NND.Width = GroupBox_MCU.Width
        GroupBox_NND.Height = GroupBox_MCU.Height
        '
        TextBox_NND_Mark.Top = Button_NND_Mark.Top + 3
        TextBox_NND_Discription.Top = Button_NND_Discription.Top + 3
        Call ViewGroup_NND()
        'TabPage_Devices
        GroupBox_Devices.Top = border
        GroupBox_Devices.Left = GroupBox_MCU.Left
        GroupBox_Devices.Width = GroupBox_MCU.Width
        GroupBox_Devices.Height = TabControl_NND.Height - TabControl_NND.ItemSize.Height - border_frame_w - border * 4
        'CheckedListBox_Devices
        CheckedListBox_Devices.Top = border * 6
        CheckedListBox_Devices.Left = border * 2
        CheckedListBox_Devices.Width = GroupBox_Devices.Width - border * 4
        ' Sized to show TypeDevicesCount rows without scrolling, plus the frame border at top and
        ' bottom.
        CheckedListBox_Devices.Height = CheckedListBox_Devices.ItemHeight * TypeDevicesCount + 2 * SystemInformation.FrameBorderSize.Height
        'Button_PathBIN
        Button_PathBIN.Top = CheckedListBox_Devices.Top + CheckedListBox_Devices.Height + border
        Button_PathBIN.Enabled = False
        '
        Label_Path.Top = Button_PathBIN.Top + 3
        Label_Device_PathBIN.Top = Button_PathBIN.Top + 4
        '
        Call Config_Devices(-1)
        '
        'TabPage_OBJ
        TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(ControlOBJ)
        ' ControlOBJ is right-aligned on the OBJ page; the object list then takes the width to its
        ' left.
        ControlOBJ.Left = TabControl_NND.ClientSize.Width - ControlOBJ.Width - border_frame_w - border * 2
        ControlOBJ.Top = 0
        ControlOBJ.VisibleMark = False
        ControlOBJ.isClosing = False
        'Button_OBJ_Mark
        Button_OBJ_Mark.Enabled = False
        Button_OBJ_Mark.Left = border
        Button_OBJ_Mark.Top = TabControl_NND.Height - TabControl_NND.ItemSize.Height - border_frame_w * 2 - Button_OBJ_Mark.Height - border
        TextBox_OBJ_Mark.Top = Button_OBJ_Mark.Top + 3
        TextBox_OBJ_Mark.Left = Button_OBJ_Mark.Left + Button_OBJ_Mark.Width
        'Button_OBJ_Discription
        Button_OBJ_Discription.Enabled = False
        Button_OBJ_Discription.Top = Button_OBJ_Mark.Top
        Button_OBJ_Discription.Left = TextBox_OBJ_Mark.Left + TextBox_OBJ_Mark.Width
        'TextBox_OBJ_Discription
        TextBox_OBJ_Discription.Top = Button_OBJ_Discription.Top + 3
        TextBox_OBJ_Discription.Left = Button_OBJ_Discription.Left + Button_OBJ_Discription.Width
        'add in TabPage
        TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(CheckListOBJ)
        CheckListOBJ.Left = border
        CheckListOBJ.Width = ControlOBJ.Left - border * 2
        CheckListOBJ.Top = border * 2
        ' Twice the MCU group height, which is the same area the two stacked groups fill on other
        ' pages.
        CheckListOBJ.Height = GroupBox_MCU.Height * 2 - border * 2
        ' FirstStart and the two flags are set before Initialize, which receives the node's array
        ' entry and the three OBJ controls.
        CheckListOBJ.FirstStart()
        CheckListOBJ.isRemark = True
        CheckListOBJ.isCheckFiltr = True
        CheckListOBJ.Initialize(mCAN, arrCAN(mCAN).arrNND(mNND), ControlOBJ, ControlOBJ2, ControlOBJ3)
        'TimerListOBJ
        arrNNDopen(mCAN, mNND) = CheckListOBJ.messHandle
        Call CheckListOBJ_TimerRefresh()
        '
        GroupBox_OBJ_Init.Left = ControlOBJ.Left
        GroupBox_OBJ_Init.Width = ControlOBJ.Width
        GroupBox_OBJ_Init.Top = ControlOBJ.Top + ControlOBJ.Height + border
        ' The init group is split into three columns and two rows. Name takes the top-right cell;
        ' Save, Load and PathFile fill the bottom row. For example, width_init 150 gives buttons
        ' 50 wide at x = border, 50+border and 100+border.
        Dim width_init As Integer = GroupBox_OBJ_Init.Width - border * 2
        Dim height_init As Integer = GroupBox_OBJ_Init.Height - border * 7
        Button_OBJ_Name.Location = New System.Drawing.Point(CInt(width_init * 2 / 3 + border), border * 5)
        Button_OBJ_Name.Size = New System.Drawing.Size(CInt(width_init / 3), CInt(height_init / 2))
        Button_OBJ_Save.Location = New System.Drawing.Point(border, CInt(height_init / 2 + border * 5))
        Button_OBJ_Save.Size = New System.Drawing.Size(CInt(width_init / 3), CInt(height_init / 2))
        Button_OBJ_Load.Location = New System.Drawing.Point(CInt(width_init / 3 + border), CInt(height_init / 2 + border * 5))
        Button_OBJ_Load.Size = New System.Drawing.Size(CInt(width_init / 3), CInt(height_init / 2))
        Button_OBJ_PathFile.Location = New System.Drawing.Point(CInt(width_init * 2 / 3 + border), CInt(height_init / 2 + border * 5))
        Button_OBJ_PathFile.Size = New System.Drawing.Size(CInt(width_init / 3), CInt(height_init / 2))
        'ToolTip
        ToolTip1.SetToolTip(Button_OBJ_Load, "Load OBJs data from file to EEPROM")
        ToolTip1.SetToolTip(Button_OBJ_Save, "Save OBJs data to file")
        ToolTip1.SetToolTip(Button_OBJ_Name, "Load OBJs names to EEPROM")
        '
        'TextBox_ALL_OBJ
        TextBox_ALL_OBJ.Text = Hex(arrCAN(mCAN).arrNND(mNND).OBJs)
        GroupBox_OBJ_Init.Visible = False
        '
        'TabPage_ISP
        GroupBox_ISP.Top = border
        GroupBox_ISP.Left = border
        GroupBox_ISP.Width = TabControl_NND.ClientSize.Width - border_frame_w - border * 2
        GroupBox_ISP.Height = TabControl_NND.Height - TabControl_NND.ItemSize.Height - border_frame_w - border * 2
        GroupBox_ISP.Tag = "ISP"
        '
        DataGrid_XAF_Config()
        DataGrid_XAF.BackgroundColor = Color.Violet
        ' Grid width is TIME_OBJ_ANSWER plus a vertical scrollbar, two 3D borders and the row
        ' header when it is visible; the next lines right-align it in the ISP group.
        DataGrid_XAF.Width = TIME_OBJ_ANSWER + SystemInformation.VerticalScrollBarWidth + SystemInformation.Border3DSize.Width * 2 + IIf(dgs.RowHeadersVisible, dgs.RowHeaderWidth, 0)
        DataGrid_XAF.Top = border * 4
        DataGrid_XAF.Left = GroupBox_ISP.Width - DataGrid_XAF.Width - border * 2
        DataGrid_XAF.Height = GroupBox_ISP.Height - border * 6 + 1
        '
        ComboBox_CRIS_FILL()
        ComboBox_CRIS.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_CRIS.Enabled = False
        ComboBox_NND.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_NND.Enabled = False
        Button_MCU_INIT.Enabled = False
        Button_MCU_ERASE.Enabled = False
        ' Node number &HFF pre-checks ISP; it is also the branch further down that removes the ISP
        ' tab.
        If mNND = &HFF Then CheckBox_ISP_ON.CheckState = CheckState.Checked
        'TabPage_BOOT
        GroupBox_Boot.Top = border
        GroupBox_Boot.Left = GroupBox_MCU.Left
        GroupBox_Boot.Width = GroupBox_MCU.Width
        GroupBox_Boot.Height = GroupBox_MCU.Height * 2
        GroupBox_Boot.Tag = "Boot"
        cbBootHW.DropDownStyle = ComboBoxStyle.DropDownList
        cmBoot = New ContextMenu
        '___
        btnGoBootAPP.Enabled = False
        btnBootEvent.Enabled = False
        btnBootEvent.ContextMenu = cmBoot

        View_BOOT_Detail(mNND)

        CheckBox_MakeCRC.Checked = True
        ' For MCU "F040", CRC generation is turned off only when the boot button text lacks "INIT"
        ' and the first character of BootInfo sorts below "3" as a string.
        If bootINFO.MCU = "F040" Then
            If Not btnBootEvent.Text.Contains("INIT") Then
                If Mid(arrCAN(mCAN).arrNND(mNND).BootInfo, 1, 1) < "3" Then CheckBox_MakeCRC.Checked = False
            End If
        End If
        '
        TabControl_NND.TabPages.Remove(TabPage_Devices)
        TabControl_NND.SelectedIndex = 0
        '
        If mNND <> 255 Then
            TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_ISP)).Enabled = False
            '_____________
            For Each NND_NND As XElement In (xdocDB.Element("Table")).Element("NND").Elements("Element")
                If NND_NND.Elements("NND_Number").Value = mNND Then
                    For Each NND_MCU As XElement In (xdocDB.Element("Table")).Element("MCU").Elements("Element")
                        If NND_NND.Elements("NND_MCU").Value = NND_MCU.Elements("ID_MCU").Value Then
                            isBoot = NND_MCU.Elements("MCU_IAP").Value
                            isISP = NND_MCU.Elements("MCU_ISP").Value
                            If NND_MCU.Elements("MCU_Model").Value = "CC01" Then
                                isISP = True
                                TabPage_ISP.Enabled = True
                            Else
                                TabControl_NND.Controls.Remove(TabPage_ISP)
                            End If
                            '
                            If Not isBoot Then
                                TabControl_NND.Controls.Remove(TabPage_BOOT)
                            End If
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
            '
            If Not virtualNND Then TabControl_NND.SelectedIndex = 1
        Else
            TabControl_NND.Controls.Remove(TabPage_ISP)
            '_____________
        End If
        '___Boot Polling
        If bootINFO.remote Then
            TabControl_NND.SuspendLayout()
            'Making the form
            TabControl_NND.TabPages.Remove(TabPage_OBJ)
            TabPage_Remote = New tabSockFiles
            TabControl_NND.Controls.Add(TabPage_Remote)
            TabPage_Remote.InitializeComponentAdd(New Point(border, border), New Size(GroupBox_MCU.Width, GroupBox_MCU.Height * 2))

            'Set the ProgressBar to the form
            TabPage_Remote.SetProgressBar(ToolStripProgressBar_NND)

            '
            TabPage_Remote.SetTabControl(TabControl_NND)
            TabPage_Remote.SetToolStripStatusLabel(ToolStripStatusLabel_NND)

            TabControl_NND.ResumeLayout(False)
            TabControl_NND.SelectedIndex = TabControl_NND.TabPages.IndexOf(TabPage_Remote)

            TabPage_Remote.SetBootInfo(bootINFO)
        End If
        '
        'Open tabPage
        '
        If bootINFO.file Then
            TabControl_NND.SuspendLayout()
            ''___Load from file
            TabPage_Files = New tabSyraVikFiles
            TabControl_NND.Controls.Add(TabPage_Files)
            '
            TabPage_Files.InitializeComponentAdd(New Point(border, border), New Size(GroupBox_MCU.Width, GroupBox_MCU.Height * 2), Me, mCAN, mNND)

            'Set the ProgressBar to the form
            TabPage_Files.SetProgressBar(ToolStripProgressBar_NND)
            '
            TabPage_Files.SetTabControl(TabControl_NND)
            TabPage_Files.SetToolStripStatusLabel(ToolStripStatusLabel_NND)
            TabControl_NND.ResumeLayout(False)
            TabControl_NND.SelectedIndex = TabControl_NND.TabPages.IndexOf(TabPage_Files)
        End If
        '
        'view TabPage from ContextMenu
        If mTAB <> -1 Then
            TabControl_NND.SelectedIndex = mTAB
        Else
            If arrCAN(mCAN).arrNND(mNND).OBJs = 0 OrElse arrCAN(mCAN).arrNND(mNND).OBJs = _WARNING Then
                TabControl_NND.SelectedIndex = 0
                TabControl_NND.Controls.Remove(TabPage_OBJ)
            End If
        End If
        'Request Answer SyraVik_OBJ for UPDATE OBJ's states
        If Not arrCAN(mCAN).arrNND(mNND).Virtual Then
            TextBox_ALL_OBJ.Enabled = False
            Dim _data(7) As Byte
            hwCAN.SendCanMsg(g_can, set_ID(&H10000000, _ME, g_XAF.CRIS), 128, 0, _data)
        End If
    End Sub '--frmNND_Load
    ''' <summary>
    ''' The remote page is terminated before it is disposed. The Try swallows any exception, so the
    ''' handler removal and cleanup below always run.
    ''' </summary>
    Private Sub frmNND_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'check socket
        Try
            If TabPage_Remote IsNot Nothing Then
                TabPage_Remote.Terminate()
                TabPage_Remote.Dispose()
                TabControl_NND.TabPages.Remove(TabPage_Remote)
                TabPage_Remote = Nothing
            End If
            btnListen.Text = "Start"
            Label_Status.Text = "Stopped"
            BW_UDPListner.CancelAsync()
            BW_UDPListner.CancelAsync()
            '
            RichTextBox1.AppendText("End : " & Now() & ":" & Now.Millisecond & vbCrLf)
        Catch ex As Exception

        End Try
        '
        RemoveHandler hwCAN.eventCANhardware, AddressOf evCAN_Hardware
        RemoveHandler evCAN.evSyraVik_Alarm, AddressOf Chip_Alarm
        RemoveHandler evCAN.evDispose, AddressOf frmDispose
        RemoveHandler evCAN.evNewNND, AddressOf EventNewNND
        RemoveHandler evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        '@@BOOT
        RemoveHandler modBoot.evBoot_Start, AddressOf nndBoot_StartBoot
        RemoveHandler modBoot.evBoot_Progress, AddressOf nndBoot_Progress
        RemoveHandler modBoot.evBoot_Finish, AddressOf nndBoot_Finish
        RemoveHandler modBoot.evBoot_Message, AddressOf nndBoot_Message

        ' The list is disposed here, and the slot cleared, so arrNNDopen no longer shows this node
        ' as open.
        CheckListOBJ.Dispose()   'Free form CheckListOBJ
        arrNNDopen(mCAN, mNND) = 0
    End Sub '--frmNND_Closing

    ''' <summary>
    ''' AutoReset is False, so this fires once per CheckListOBJ_TimerRefresh call and does not rearm
    ''' itself. It sends nothing for node 0, an empty list or zero objects. Otherwise it sends one
    ''' message whose first byte is _WARNING.
    ''' </summary>
    Private Sub TimerListOBJ_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerListOBJ.Elapsed
        If mNND = 0 OrElse CheckListOBJ.Items.Count = 0 OrElse arrCAN(mCAN).arrNND(mNND).OBJs = 0 Then Exit Sub
        'task
        Dim b(7) As Byte
        b(0) = _WARNING
        hwCAN.SendCanMsg(mCAN, g_id_obj(&H10200000, mNND, _ME, 0), &H80, 1, b)
    End Sub '--TimerListOBJ_Elapsed
    ''' <summary>
    ''' The timer is stopped before its settings change. SynchronizingObject = Me raises Elapsed on
    ''' the form's thread, so the handler can read CheckListOBJ.Items.
    ''' </summary>
    Private Sub CheckListOBJ_TimerRefresh()
        TimerListOBJ.Stop()
        TimerListOBJ.AutoReset = False
        TimerListOBJ.SynchronizingObject = Me
        TimerListOBJ.Interval = TIME_LISTOBJ_REFRESH
        TimerListOBJ.Start()
    End Sub '--CheckListOBJ_TimerRefresh
    ''' <summary>
    ''' Closes the form only when its own channel is disconnected or stopped; events from other
    ''' channels are ignored.
    ''' </summary>
    Private Sub evCAN_Hardware(ByVal _handle As Byte, _event As Integer)
        If _handle <> mCAN Then Exit Sub
        Select Case _event
            Case eventTypeCAN.DISCONNECT_DEVICE_CAN, eventTypeCAN.STOP_CAN
                Me.Close()
        End Select
    End Sub '--evCAN_Hardware
    ''' <summary>
    ''' Only the first alarm byte is read, so _alarm needs at least one element. Code 1 closes the
    ''' form unless ChB_AutoClose is checked.
    ''' </summary>
    Private Sub Chip_Alarm(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _alarm() As Byte)
        If Not (_can = mCAN And _nnd = mNND) Then Exit Sub
        Dim DID As Byte = _alarm(0)
        Select Case DID
            Case 1
                If ChB_AutoClose.Checked = False Then
                    Me_Close()
                End If
        End Select
    End Sub '--Chip_Alarm
    Private Delegate Sub Me_Close_SAFE()
    ''' <summary>
    ''' Invoke blocks the calling thread until the UI thread has closed and disposed the form.
    ''' </summary>
    Private Sub Me_Close()
        ' Verify the control calling thread... if not Me, not owning the control's corresponding Window handle (which is this calling thread)
        If Me.InvokeRequired Then
            ' If it's not you (e.g. a worker thread) call the delegate one more time
            ' But in this time in the right thread.
            Dim d As New Me_Close_SAFE(AddressOf Me_Close)
            Me.Invoke(d, New Object() {})
        Else
            Me.Close()
            MyBase.Dispose()
        End If
    End Sub '--Me_Close
    ''' <summary>
    ''' Brings this window to the front when a new-node event names its channel and node.
    ''' </summary>
    Private Sub EventNewNND(ByVal _can As Byte, ByVal _nnd As Byte, ByVal sender As Object)
        If Not (_nnd = mNND And _can = mCAN) Then Exit Sub
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Forwards only this node's info messages to evCAN_MessInfo_UPDATE.
    ''' </summary>
    Private Sub evCAN_MessInfo(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _id As Integer, ByRef _data() As Byte)
        If Not (_nnd = mNND And _can = mCAN) Then Exit Sub
        evCAN_MessInfo_UPDATE(_id, _data)
    End Sub
End Class
