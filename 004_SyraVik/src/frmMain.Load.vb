' Builds and starts the main utility window. InitializeComponentAdd sizes the form to the screen's
' working area and stacks the CAN, CRIS/NND, message-count and splitter sections top-down, using a
' running _top offset so each section starts where the previous one ended. It also lays out the
' OBJ, Boot, Chip and LOG tab pages inside the splitter's lower panel. frmMain_Load first reads
' the saved settings, then fills the CRIS list, and then reads the settings a second time to
' restore the CRIS selection. It then creates the hardware object, starts a half-second timer and
' attaches the CAN and boot event handlers.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports SyraVik.osmc
Imports SyraVik.Main
Imports SyraVik.Map
Imports SyraVik.Filter
Imports SyraVik.Connection


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponentAdd()
        'frmMain
        'main form
        Me.SuspendLayout()
        Me.Text = "SyraVik utility"
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.FixedWidth Or ControlStyles.FixedHeight Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Dim _top As Integer = 0
        _top = 24
        Me.StatusPanelLabel.Text = ""
        Me.StatusStrip1.Text = ""
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.UpdateStyles()
        border_frame_w = 0
        border_frame_h = 0
        width_area = toolbar_width
        width_wo_border = width_area - 2 * border
        Me.ClientSize = New Size(toolbar_width, System.Windows.Forms.SystemInformation.WorkingArea.Height - System.Windows.Forms.SystemInformation.MenuHeight - 2 * System.Windows.Forms.SystemInformation.BorderSize.Height)
        Me.Size = New Size(toolbar_width, System.Windows.Forms.SystemInformation.WorkingArea.Height - System.Windows.Forms.SystemInformation.MenuHeight)
        Dim pnt As System.Drawing.Point = CheckScreensResolutions()
        Me.MinimumSize = New Size(Me.Size.Width + 24, pnt.X - 50)
        Me.MaximumSize = New Size(width_area * 3, pnt.Y)
        Me.Left = 0
        Me.Top = 0


        '  add === CAN ===

        GroupBox_CAN.Top = _top
        GroupBox_CAN.Left = border
        GroupBox_CAN.Width = width_wo_border
        CheckBox_AllCAN.Top = border * 4 + 2
        CheckBox_AllCAN.Left = border * 2
        Button_CAN_FORM.Left = width_wo_border - Button_CAN_FORM.Width - border * 2
        Button_CAN_FORM.Top = border * 3 + 1
        ComboBox_SelCAN.Top = border * 3 + 1
        ComboBox_SelCAN.Left = Button_CAN_FORM.Left - ComboBox_SelCAN.Width
        GroupBox_CAN.Height = ComboBox_SelCAN.Top + ComboBox_SelCAN.Height + border + 1
        ComboBox_SelCAN.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_SelCAN.Items.Add("1")
        ComboBox_SelCAN.Items.Add("2")
        ComboBox_SelCAN.Items.Add("3")
        ComboBox_SelCAN.Items.Add("4")
        ComboBox_SelCAN.SelectedIndex = 0

        _top += GroupBox_CAN.Height

        '  add === CRIS / NND ===

        GroupBox_CRIS_NND.Text = "CRIS / NND"
        GroupBox_CRIS_NND.Top = _top
        GroupBox_CRIS_NND.Left = border
        GroupBox_CRIS_NND.Width = width_wo_border
        ComboBox_CRIS.Left = border * 2
        ComboBox_CRIS.Top = border * 4 + 2
        ComboBox_CRIS.Width = width_wo_border - border * 4
        ComboBox_CRIS.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_NND.Top = ComboBox_CRIS.Top + ComboBox_CRIS.Height + border
        ComboBox_NND.Left = border * 2
        ComboBox_NND.DropDownStyle = ComboBoxStyle.DropDownList
        NumericUpDown_NND.Width = NumericUpDown_NND.Controls(0).Width
        NumericUpDown_NND.Top = ComboBox_NND.Top
        NumericUpDown_NND.Left = ComboBox_NND.Left + ComboBox_NND.Width
        Label_ChipMode.Top = ComboBox_NND.Top + border
        Label_ChipMode.Left = NumericUpDown_NND.Left + NumericUpDown_NND.Width + border
        GroupBox_CRIS_NND.Height = ComboBox_NND.Top + ComboBox_NND.Height + border + 2

        _top += GroupBox_CRIS_NND.Height + border

        AddHandler ComboBox_NND.SelectedIndexChanged, AddressOf ComboBox_NND_SelectedIndexChanged

        '  add === Label_MessCount and btnClientBuffFree ===

        Label_MessCount.Top = _top
        Label_MessCount.Left = 0
        Label_MessCount.Width = width_wo_border - btnClientBuffFree.Width + border
        _top += Label_MessCount.Height + 1
        Label_MessCount.Text = "mess/sec"
        btnClientBuffFree.Left = Label_MessCount.Width
        btnClientBuffFree.Top = Label_MessCount.Top
        ToolTip1.SetToolTip(btnClientBuffFree, "Force free client stream buffer")


        '  add === TAB CONTROL ===

        CheckedListBox_NND.Top = 0
        CheckedListBox_NND.Left = border
        CheckedListBox_NND.Width = width_wo_border
        CheckedListBox_NND.Height = 6 * check_nnd_height + 2

        TabControl1.Top = 0
        TabControl1.Left = -1
        TabControl1.Width = ClientSize.Width + 1 + border
        TabControl1.Height = ClientSize.Height - CheckedListBox_NND.Height - StatusStrip1.Height - _top - border
        TabControl1.TabPages.Item("TabPage_Boot").UseVisualStyleBackColor = False
        TabControl1.TabPages.Item("TabPage_Chip").UseVisualStyleBackColor = False
        TabControl1.TabPages.Item("TabPage_LOG").UseVisualStyleBackColor = False
        TabControl1.TabPages.Item("TabPage_OBJ").UseVisualStyleBackColor = False

        Me.Controls.Add(SplitContainer1)
        AddHandler SplitContainer1.SplitterMoved, AddressOf SplitContainer1_SplitterMoved
        AddHandler SplitContainer1.DoubleClick, AddressOf SplitContainer1_DoubleClick
        SplitContainer1.Orientation = Orientation.Horizontal
        SplitContainer1.Name = "SplitContainer1"
        SplitContainer1.Top = _top
        SplitContainer1.SplitterWidth = border
        SplitContainer1.SplitterIncrement = check_nnd_height
        SplitContainer1.Size = New Size(width_area, ClientSize.Height - StatusStrip1.Height - _top - bbvHeight)

        SplitContainer1.Panel1MinSize = check_nnd_min_lines * check_nnd_height + check_nnd_pix_fix
        SplitContainer1.Panel2MinSize = 8 * border + ComboBox_ModelCheck.Height + check_nnd_min_lines * check_nnd_height + ControlOBJ.Height
        SplitContainer1.Panel1.Controls.Add(CheckedListBox_NND)
        SplitContainer1.Panel2.Controls.Add(TabControl1)
        SplitContainer1.SplitterDistance = 8 * check_nnd_height + check_nnd_pix_fix

        BusBusyView_Init()

        '  add === TAB CONTROL / OBJ ===

        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(ControlOBJ)
        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(ControlOBJ2)
        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(ControlOBJ3)

        ControlOBJ.Left = 1
        ControlOBJ.Top = 0
        ControlOBJ.VisibleMark = True
        ControlOBJ.isClosing = False

        ControlOBJ2.Top = 0
        ControlOBJ2.Left = ControlOBJ.Width + 4

        ControlOBJ3.Top = 0
        ControlOBJ3.Left = ControlOBJ.Width + ControlOBJ2.Width + 8

        ControlOBJ2.VisibleMark = True
        ControlOBJ2.isClosing = False
        ControlOBJ3.VisibleMark = True
        ControlOBJ3.isClosing = False

        ControlOBJ2.Visible = False
        ControlOBJ3.Visible = False
        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(ComboBox_ModelCheck)
        ComboBox_ModelCheck.Left = 0
        ComboBox_ModelCheck.Top = ControlOBJ.Height
        ComboBox_ModelCheck.Width = width_wo_border
        ComboBox_ModelCheck.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_ModelCheck.Items.AddRange(New Object() {"¤  bit 0  «hardware»", "¤  bit 1  «keyswitch»", "¤  bit 2  «state»", "¤  bit 3  «inverse»", "¤  bit 4  «stick»", "¤  bit 5  «view»", "¤  bit 6  «function»", "¤  bit 7  «indication»"})
        ComboBox_ModelCheck.SelectedIndex = 0
        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_OBJ)).Controls.Add(CheckListOBJ)
        CheckListOBJ.Left = 0
        CheckListOBJ.Top = ControlOBJ.Height + ComboBox_ModelCheck.Height + border
        CheckListOBJ.Width = width_wo_border
        CheckListOBJ.Height = TabControl1.ClientSize.Height - ComboBox_ModelCheck.Height - ControlOBJ.Height - fix_height
        CheckListOBJ.FirstStart()
        CheckListOBJ.Font = New Font(ninaFont_famalyName, ninaFont_emSize, ninaFont_style, GraphicsUnit.Point, ninaFont_gdiCharSet)
        CheckListOBJ_messHandle = CheckListOBJ.messHandle
        '  add === TAB CONTROL / BOOT ===
        CheckBox_StartApp.Top = border * 5
        CheckBox_StartApp.Left = border * 3
        CheckBox_GoBoot.Top = border * 5
        CheckBox_GoBoot.Left = width_wo_border / 2
        Button_PrgProg.Top = CheckBox_StartApp.Top + CheckBox_StartApp.Height + border
        Button_PrgProg.Left = border * 2
        Button_PrgProg.Width = width_wo_border - border * 4
        Button_PrgBoot.Top = Button_PrgProg.Top + Button_PrgProg.Height
        Button_PrgBoot.Left = border * 2
        Button_PrgBoot.Width = width_wo_border - border * 4
        GroupBox_MCU.Height = Button_PrgBoot.Top + Button_PrgBoot.Height + border * 2
        GroupBox_MCU.Left = 0
        GroupBox_MCU.Width = width_wo_border
        '  add === TAB CONTROL / CHIP ===

        TabControl1.TabPages(TabControl1.TabPages.IndexOf(TabPage_Chip)).Controls.Add(ctrlsendmes)
        ctrlsendmes.Left = 1
        ctrlsendmes.Top = 0
        ctrlsendmes.Width = width_area * 3
        ctrlsendmes.Height = SplitContainer1.Panel2.Height - 41

        '  add === TAB CONTROL / LOG ===

        CheckBox_FiltrCAN.Top = border * 6
        CheckBox_FiltrCAN.Left = border * 2
        CheckBox_FiltrCRIS.Top = border * 6
        CheckBox_FiltrCRIS.Left = width_wo_border / 2
        CheckBox_FiltrNND.Top = CheckBox_FiltrCAN.Top + CheckBox_FiltrCAN.Height + border
        CheckBox_FiltrNND.Left = border * 2
        CheckBox_FiltrOBJ.Top = CheckBox_FiltrCAN.Top + CheckBox_FiltrCAN.Height + border
        CheckBox_FiltrOBJ.Left = width_wo_border / 2
        ComboBox_FiltrMess.Top = CheckBox_FiltrNND.Top + CheckBox_FiltrNND.Height + border
        ComboBox_FiltrMess.Left = border * 2
        ComboBox_FiltrMess.Width = width_wo_border - border * 4
        _top = border
        CheckBox_ViewMess.Top = _top
        CheckBox_ViewMess.Left = border * 2
        _top += CheckBox_ViewMess.Height + border
        CheckBox_FiltrLOG.Top = _top
        CheckBox_FiltrLOG.Left = border * 2

        GroupBox_FiltrMess.Height = ComboBox_FiltrMess.Top + ComboBox_FiltrMess.Height + border * 2
        GroupBox_FiltrMess.Top = CheckBox_FiltrLOG.Top
        GroupBox_FiltrMess.Left = 0
        GroupBox_FiltrMess.Width = width_wo_border
        GroupBox_FiltrMess.Enabled = isFiltrLOG
        _top += GroupBox_FiltrMess.Height + border

        ListBox_LOG.Top = _top
        ListBox_LOG.Left = 0
        ListBox_LOG.Width = width_wo_border
        ListBox_LOG.Height = TabControl1.ClientSize.Height - ListBox_LOG.Top - fix_height
        ListBox_LOG.Font = New Font("Haettenschweiler CAN", 8)
        ListBox_LOG.ScrollAlwaysVisible = True
        ListBox_LOG.ContextMenu = ContextMenu_LOG
        ContextMenu_LOG.MenuItems.Add("Clear", AddressOf ListBox_Mess_Clear)
        ContextMenu_LOG.MenuItems.Add("Save as ...", AddressOf ListBox_Mess_Save)

        SetToolTip()

        '  add === GroupBox_NND_Boot ===
        GroupBox_NND_Boot.Top = 0
        GroupBox_NND_Boot.Left = 0
        GroupBox_NND_Boot.Width = width_wo_border

        Me.ClientSize = New Point(Me.ClientSize.Width, System.Windows.Forms.SystemInformation.WorkingArea.Height)

        SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region " == form load , close, dispose =="


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim portNum As Integer

        '  SyraVik  ===================

        If Not isStartOK Then
            ' When isStartOK is false the form closes here, so no settings, timer, hardware object
            ' or event handlers are set up.
            Me.Close()
            Exit Sub
        End If
        StartForm = Me

        InitContextMenu_NND()

        ' load from xdoc

        For Each setting As XElement In xdoc.Element("Table").Elements("Element")
            ' Each setting element pairs a Name with a Value, and names not listed here are
            ' ignored. Values are converted implicitly from the element text into the target
            ' variable's type.
            Select Case setting.Element("Name").Value
                Case "Debug"
                    isDebug = setting.Elements("Value").Value
                Case "ViewMessages"
                    isViewMess = setting.Elements("Value").Value
                Case "GoBoot"
                    isGoBoot = setting.Elements("Value").Value
                Case "StartApp"
                    isStartApp = setting.Elements("Value").Value
                Case "HeightListNND"
                    Try
                        ' If the value will not convert or is outside the splitter's allowed
                        ' range, the exception is caught and the stored value is cleared.
                        SplitContainer1.SplitterDistance = setting.Elements("Value").Value
                    Catch ex As Exception
                        Try
                            setting.Elements("Value").Value = Nothing
                        Catch exv As Exception
                        End Try
                    End Try
                Case "Port"
                    Try
                        ' portNum stays 0 when there is no Port entry. An unconvertible value is
                        ' replaced by the current PORT_NUM_CAN_SERVER, and that value is written
                        ' back into the settings.
                        portNum = setting.Elements("Value").Value
                    Catch ex As Exception
                        Try
                            portNum = modSyraVikSock.PORT_NUM_CAN_SERVER
                            setting.Elements("Value").Value = portNum

                        Catch exv As Exception
                        End Try
                    End Try
                Case "CAN"
                    Try
                        ' A value that does not fit in a Byte is replaced in the settings by the
                        ' current g_can.
                        g_can = CType(setting.Elements("Value").Value, Byte)
                    Catch ex As Exception
                        Try
                            setting.Elements("Value").Value = g_can
                        Catch exv As Exception
                        End Try
                    End Try
                Case "OlwaysOnTop"
                    SetOnTop(setting.Elements("Value").Value)
            End Select
        Next

        ' for MenuItem_port10000

        modSyraVikSock.PORT_NUM_CAN_SERVER = portNum
        MenuItem_Port10002.Checked = False
        MenuItem_Port10012.Checked = False
        MenuItem_Port10022.Checked = False
        MenuItem_Port10032.Checked = False
        ' Only these four ports are accepted, and all four items were unchecked first so exactly
        ' one ends up checked. Any other value, such as 0 from a missing entry, falls back to
        ' 10002.
        If portNum = 10002 Then
            MenuItem_Port10002.Checked = True
        ElseIf portNum = 10012 Then
            MenuItem_Port10012.Checked = True
        ElseIf portNum = 10022 Then
            MenuItem_Port10022.Checked = True
        ElseIf portNum = 10032 Then
            MenuItem_Port10032.Checked = True
        Else
            modSyraVikSock.PORT_NUM_CAN_SERVER = 10002
            MenuItem_Port10002.Checked = True
        End If


        ' Clamps the CAN number to 1..4; for example, 0 or 7 becomes 1. Subtracting 1 then maps it
        ' onto the combo items "1" to "4".
        If g_can < 1 Or g_can > 4 Then g_can = 1
        ComboBox_SelCAN.SelectedIndex = g_can - 1

        '   select g_can

        bCANserver = False
        bTimeOut = False
        byteWaitRequest = _WARNING


        For Each xelement2 As XElement In xdocDB.Element("Table").Element("CRIS").Elements("Element")
            ' Builds each entry as a two-digit hex ID plus the name. For example, ID 10 gives Hex
            ' "A", then "0A", then "0A - name". Only the last two hex digits are kept.
            ComboBox_CRIS.Items.Add(Strings.Right("0" & Hex(xelement2.Elements("ID_CRIS").Value), 2) & " - " & xelement2.Elements("CRIS_Name").Value)
        Next

        '   Filtr message = false

        isFiltrLOG = False

        '   ChipMode = none

        byteChipMode = 0

        '  to_map3


        ReDim arrNNDopen(MAX_CAN, MAX_NND)

        ' arr CAN
        ReDim arrCAN(MAX_CAN)

        ' arrCAN runs from 0 to MAX_CAN, but only elements 1 to MAX_CAN get an NND array.
        For i As Integer = 1 To MAX_CAN
            ReDim arrCAN(i).arrNND(MAX_NND)
        Next

        ' This second pass runs after ComboBox_CRIS is filled, because the saved CRIS index is
        ' checked against the item count.
        For Each setting As XElement In xdoc.Element("Table").Elements("Element")
            Dim valname As String = setting.Element("Name").Value
            Select Case valname
                Case "CRIS"
                    Try
                        Dim val1 As Integer = setting.Elements("Value").Value
                        ' Accepts only values from 1 to Count-2. For example, with 5 items, values
                        ' 1 to 3 are selected and 0 or 4 are ignored.
                        If val1 > 0 And val1 < ComboBox_CRIS.Items.Count - 1 Then
                            SELECT_CRIS(CType(val1, Byte))
                        End If
                    Catch ex As Exception
                        Try
                            setting.Elements("Value").Value = Nothing
                        Catch exv As Exception
                        End Try
                    End Try
            End Select
        Next

        hwCAN = New clsHwCAN

        ' ready to start
        StartForm.IsInitialized = True
        isBusy = False
        ' The timer raises its Elapsed event every 500 ms, and it is marshalled onto the form's
        ' thread.
        TimerHalfSEC.SynchronizingObject = Me
        TimerHalfSEC.Interval = 500
        TimerHalfSEC.Start()

        '  evente_CAN

        LogMessage_Filter_Prepare()

        ' for port 10000

        MenuItem_View.MenuItems.AddRange({MenuItem_AlwaysOnTop})
        MenuItem_AlwaysOnTop.Text = "Olways On Top"

        ' The evCAN events are routed to the form's handlers. They are attached once per load.
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo

        AddHandler evCAN.evSyraVik_Alarm, AddressOf Chip_Alarm

        AddHandler evCAN.evCommandStart, AddressOf CommandMessageStart
        AddHandler evCAN.evCommandStop, AddressOf CommandMessageStop
        AddHandler evCAN.evNewNND, AddressOf EventNewNND
        AddHandler evCAN.evRemoveNND, AddressOf EventRemoveNND
        AddHandler evCAN.evPrintMessage, AddressOf EventPrintMessage
        AddHandler evCAN.evStatusMessage, AddressOf EventStatusMessage
        AddHandler evCAN.evLogMessage, AddressOf EventLogMessage
        AddHandler evCAN.evDispose, AddressOf EventDispose
        AddHandler evCAN.evNewChipMode, AddressOf EventNewChipMode
        AddHandler evCAN.evRecordsetsRefresh, AddressOf EventRecordsetsRefresh


        '  eventes for boot
        ' ================================
        '  Bootload Events

        AddHandler evBoot_Start, AddressOf nndBoot_StartBoot
        AddHandler evBoot_Progress, AddressOf nndBoot_Progress
        AddHandler evBoot_Finish, AddressOf nndBoot_Finish
        AddHandler evBoot_Message, AddressOf nndBoot_Message

        ' Setting the maximum width first forces a resize. The second assignment is then held at
        ' least at the MinimumSize width set during layout.
        Me.Width = Me.MaximumSize.Width
        Me.Width = width_wo_border
        ' Only the first OBJ control stays visible after loading.
        ControlOBJ2.Visible = False
        ControlOBJ3.Visible = False

        Check_enabled_features()

        Reset_TSCB_MCU()
        Update_ToolTipCRIS()

    End Sub

    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub


#End Region

End Class
