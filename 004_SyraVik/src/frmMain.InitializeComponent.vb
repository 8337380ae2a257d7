' Builds the main window: a classic menu bar, a six-button toolbar, CAN and CRIS/NND selector
' groups, a four-page tab control (OBJ, LOG, Boot, Chip), a message-count row and a status strip.
' InitializeComponent creates every control first, then suspends layout on each container and sets
' properties. It resumes layout in the same order, so the controls are not laid out again after
' each property change. Fields are declared WithEvents so handlers in the rest of the partial
' class can attach through Handles clauses. KeyPreview is on, so the form receives key presses
' before the focused control does.
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' First top-level menu (index 0); its seven items include two "-" separators, at positions 1
    ''' and 5.
    ''' </summary>
    Private WithEvents MenuItem_File As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Top-level menu with the caption "#" (index 1), holding Analizer, Remote Update, Chip, OBJ,
    ''' Message, Set Time and Port.
    ''' </summary>
    Private WithEvents MenuItem_Tools As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Analizer As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Placed on the Boot tab page; that page is a local variable in InitializeComponent, so it has
    ''' no field and is reachable only through TabControl1.Controls.
    ''' </summary>
    Private WithEvents GroupBox_NND_Boot As System.Windows.Forms.GroupBox
    Private WithEvents Button_LoadCheckedNND As System.Windows.Forms.Button
    Private WithEvents Button_LoadSelectNND As System.Windows.Forms.Button
    Private WithEvents Button_LoadAllNND As System.Windows.Forms.Button
    Private WithEvents CheckBox_KeepBoot As System.Windows.Forms.CheckBox
    Private WithEvents CheckBox_BootDeveloper As System.Windows.Forms.CheckBox
    Private WithEvents CheckBox_BootEEPROM As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Starts disabled; nothing in the designer enables it.
    ''' </summary>
    Private WithEvents Button_StopMultiLoad As System.Windows.Forms.Button
    Private WithEvents MenuItem_OBJ As System.Windows.Forms.MenuItem
    Private WithEvents mnuObjectEnableFeatures As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Messages As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Both this and MenuItemm_Mess_Send start disabled, so their submenus (Start/Erase and Clear
    ''' All Cross/Firmware Upgrade) cannot be opened until code enables them.
    ''' </summary>
    Private WithEvents MenuItem_APP As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Mess_JmpAdr As System.Windows.Forms.MenuItem
    Private WithEvents MenuItemm_Mess_ErrApp As System.Windows.Forms.MenuItem
    Private WithEvents MenuItemm_Mess_Send As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Demo As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Mess_Send_ClearAllCross As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_DemoAddNND As System.Windows.Forms.MenuItem
    Private WithEvents MenuItemDemo_RemoveNND As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The first three port items set RadioCheck, so they draw a bullet when checked; none is
    ''' checked here.
    ''' </summary>
    Private WithEvents MenuItem_Port As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Port10002 As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Port10012 As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Port10022 As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Port10032 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Hidden with Visible = False, which removes the whole Mode/Init/Programm branch from the
    ''' Tools menu unless code shows it.
    ''' </summary>
    Private WithEvents MenuItem_Chip As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipMode As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipModeISP As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipInit As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipInitNew As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrg As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrgBoot As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrgFlash As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrgEEPROM As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrgXAF As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_ChipPrgI2C As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Help As System.Windows.Forms.MenuItem
    Private WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Private WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_Exit As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Private WithEvents mnuExit As System.Windows.Forms.MenuItem
    Private WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Each Set Time item carries a Tag of "UTC", "SYS" or "APP", so one shared handler can read
    ''' Tag to tell which item was clicked.
    ''' </summary>
    Private WithEvents MenuItem_SetTimeUTC As System.Windows.Forms.MenuItem
    Private WithEvents MenuItem_SetTimeSYS As System.Windows.Forms.MenuItem
    Friend WithEvents CheckedListBox_NND As System.Windows.Forms.CheckedListBox
    Private WithEvents ContextMenu_NND As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Uses ContextMenu_CRIS on right-click and ToolTip_CRIS for hover text. IntegralHeight is off,
    ''' so the drop-down is exactly 220 px rather than rounded to whole rows.
    ''' </summary>
    Private WithEvents ComboBox_CRIS As System.Windows.Forms.ComboBox
    Private WithEvents mnuObjectSavePos As System.Windows.Forms.MenuItem
    Private WithEvents mnuObjectLoadPos As System.Windows.Forms.MenuItem
    Private WithEvents ContextMenu_CRIS As System.Windows.Forms.ContextMenuStrip
    Private WithEvents TSMenuItem_PathAPP As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuApplication As System.Windows.Forms.MenuItem
    Private WithEvents menuitemVOBJ_Info As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Holds seven MCU family entries; DropDownWidth 300 lets the long captions show in full past
    ''' the 121 px box.
    ''' </summary>
    Private WithEvents TSComboBox_MCU As System.Windows.Forms.ToolStripComboBox
    Private WithEvents CheckBox_AllCAN As System.Windows.Forms.CheckBox
    Private WithEvents ComboBox_SelCAN As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Created disabled. Enabled passes down to child controls, so the four filter check boxes and
    ''' ComboBox_FiltrMess inside it are disabled too.
    ''' </summary>
    Private WithEvents GroupBox_FiltrMess As System.Windows.Forms.GroupBox
    Private WithEvents CheckBox_FiltrOBJ As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_FiltrMess As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_FiltrCRIS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_FiltrNND As System.Windows.Forms.CheckBox
    Private WithEvents CheckBox_FiltrCAN As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Has no text and sits at (3,22), over the left edge of GroupBox_FiltrMess at (-2,22), where
    ''' that group's caption starts with blank space.
    ''' </summary>
    Friend WithEvents CheckBox_FiltrLOG As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ViewMess As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox_CAN As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox_CRIS_NND As System.Windows.Forms.GroupBox
    Private WithEvents Label_DeviceCounter As System.Windows.Forms.Label
    Friend WithEvents CheckBox_All As System.Windows.Forms.CheckBox
    Private WithEvents Label_ChipMode As System.Windows.Forms.Label
    ''' <summary>
    ''' Hexadecimal, with Minimum, Maximum and Value all 255, so it displays FF and cannot step
    ''' until code widens the range; it is also read-only and disabled.
    ''' </summary>
    Private WithEvents NumericUpDown_NND As System.Windows.Forms.NumericUpDown
    Private WithEvents ComboBox_NND As System.Windows.Forms.ComboBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Tab images come from ImageList_Icon through ImageIndex: Chip 0, Boot 1, OBJ 2, LOG 3.
    ''' SizeMode Fixed keeps every tab at 34 x 20.
    ''' </summary>
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Private WithEvents TabPage_OBJ As System.Windows.Forms.TabPage
    Private WithEvents TabPage_LOG As System.Windows.Forms.TabPage
    Private WithEvents TabPage_Chip As System.Windows.Forms.TabPage
    Private WithEvents GroupBox_MCU As System.Windows.Forms.GroupBox
    Private WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Private WithEvents Button_PrgProg As System.Windows.Forms.Button
    Private WithEvents Button_PrgBoot As System.Windows.Forms.Button
    ''' <summary>
    ''' This control and CheckBox_GoBoot are RadioButtons that share GroupBox_MCU, so checking one
    ''' clears the other.
    ''' </summary>
    Friend WithEvents CheckBox_StartApp As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_GoBoot As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Its four images are loaded from the form's resource stream, and each key is set to an empty
    ''' name.
    ''' </summary>
    Private WithEvents ImageList_Icon As System.Windows.Forms.ImageList
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents ListBox_LOG As System.Windows.Forms.ListBox
    Private WithEvents Label_MessCount As System.Windows.Forms.Label
    Private WithEvents ContextMenu_LOG As System.Windows.Forms.ContextMenu
    Private WithEvents ComboBox_ModelCheck As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Located at y = 450 with height 22, which puts it exactly on the bottom edge of the 472 px
    ''' client area.
    ''' </summary>
    Private WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Private WithEvents StatusPanelLabel As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A CheckBox with Button appearance, so it toggles between pressed and released; its text is
    ''' drawn in a symbol font.
    ''' </summary>
    Private WithEvents btnClientBuffFree As System.Windows.Forms.CheckBox
    Private WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbPref As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbChip As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbAnalizer As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbApp As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Six 24 px buttons make 6 x 24 = 144 px, which matches MaximumSize 144 x 24. CanOverflow is
    ''' off, so no button is moved to an overflow menu.
    ''' </summary>
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Ticks every 500 ms once started; Enabled is not set here, so it is idle at start.
    ''' </summary>
    Private WithEvents TimerMultiLoadAPP As System.Windows.Forms.Timer
    Private WithEvents ToolTip_CRIS As ToolTip
    ''' <summary>
    ''' Both items toggle on click; Object relocation starts checked and Auto-load APP starts
    ''' unchecked. This menu is not attached to any control in InitializeComponent.
    ''' </summary>
    Private WithEvents ContextMenu_EnableFeaures As ContextMenuStrip
    Private WithEvents TSMI_EnableRelocation As ToolStripMenuItem
    Private WithEvents TSMI_AutoLoadAPP As ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim tabPageBoot As System.Windows.Forms.TabPage
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.GroupBox_NND_Boot = New System.Windows.Forms.GroupBox()
        Me.Button_StopMultiLoad = New System.Windows.Forms.Button()
        Me.Button_LoadCheckedNND = New System.Windows.Forms.Button()
        Me.Button_LoadSelectNND = New System.Windows.Forms.Button()
        Me.Button_LoadAllNND = New System.Windows.Forms.Button()
        Me.CheckBox_KeepBoot = New System.Windows.Forms.CheckBox()
        Me.CheckBox_BootDeveloper = New System.Windows.Forms.CheckBox()
        Me.CheckBox_BootEEPROM = New System.Windows.Forms.CheckBox()
        Me.ComboBox_ModelCheck = New System.Windows.Forms.ComboBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem_File = New System.Windows.Forms.MenuItem()
        Me.mnuApplication = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.menuitemVOBJ_Info = New System.Windows.Forms.MenuItem()
        Me.miFirmwarePack = New System.Windows.Forms.MenuItem()
        Me.mnuOpenNNDdir = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Tools = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Analizer = New System.Windows.Forms.MenuItem()
        Me.MenuItem_RemoteUpdate = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Chip = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipMode = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipModeISP = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipModeSmart = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipInit = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipInitNew = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipInitClear = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrg = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrgBoot = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrgFlash = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrgEEPROM = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrgXAF = New System.Windows.Forms.MenuItem()
        Me.MenuItem_ChipPrgI2C = New System.Windows.Forms.MenuItem()
        Me.MenuItem_OBJ = New System.Windows.Forms.MenuItem()
        Me.mnuObjectCloseAll = New System.Windows.Forms.MenuItem()
        Me.mnuObjectSavePos = New System.Windows.Forms.MenuItem()
        Me.mnuObjectLoadPos = New System.Windows.Forms.MenuItem()
        Me.mnuObjectEnableFeatures = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Messages = New System.Windows.Forms.MenuItem()
        Me.MenuItem_APP = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Mess_JmpAdr = New System.Windows.Forms.MenuItem()
        Me.MenuItemm_Mess_ErrApp = New System.Windows.Forms.MenuItem()
        Me.MenuItemm_Mess_Send = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Mess_Send_ClearAllCross = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Mess_Send_FirmwareUpgrade = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Demo = New System.Windows.Forms.MenuItem()
        Me.MenuItem_DemoAddNND = New System.Windows.Forms.MenuItem()
        Me.MenuItemDemo_RemoveNND = New System.Windows.Forms.MenuItem()
        Me.MenuItem_SetTime = New System.Windows.Forms.MenuItem()
        Me.MenuItem_SetTimeUTC = New System.Windows.Forms.MenuItem()
        Me.MenuItem_SetTimeSYS = New System.Windows.Forms.MenuItem()
        Me.MenuItem_SetTimeAPP = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Port = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Port10002 = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Port10012 = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Port10022 = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Port10032 = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Help = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Exit = New System.Windows.Forms.MenuItem()
        Me.sortAllObj = New System.Windows.Forms.MenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CheckedListBox_NND = New System.Windows.Forms.CheckedListBox()
        Me.ContextMenu_NND = New System.Windows.Forms.ContextMenu()
        Me.ComboBox_CRIS = New System.Windows.Forms.ComboBox()
        Me.ContextMenu_CRIS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMenuItem_PathAPP = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSComboBox_MCU = New System.Windows.Forms.ToolStripComboBox()
        Me.CheckBox_AllCAN = New System.Windows.Forms.CheckBox()
        Me.ComboBox_SelCAN = New System.Windows.Forms.ComboBox()
        Me.GroupBox_FiltrMess = New System.Windows.Forms.GroupBox()
        Me.CheckBox_FiltrOBJ = New System.Windows.Forms.CheckBox()
        Me.ComboBox_FiltrMess = New System.Windows.Forms.ComboBox()
        Me.CheckBox_FiltrCRIS = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FiltrNND = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FiltrCAN = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FiltrLOG = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ViewMess = New System.Windows.Forms.CheckBox()
        Me.GroupBox_CAN = New System.Windows.Forms.GroupBox()
        Me.Button_CAN_FORM = New System.Windows.Forms.Button()
        Me.GroupBox_CRIS_NND = New System.Windows.Forms.GroupBox()
        Me.Label_DeviceCounter = New System.Windows.Forms.Label()
        Me.CheckBox_All = New System.Windows.Forms.CheckBox()
        Me.Label_ChipMode = New System.Windows.Forms.Label()
        Me.NumericUpDown_NND = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_NND = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_OBJ = New System.Windows.Forms.TabPage()
        Me.TabPage_LOG = New System.Windows.Forms.TabPage()
        Me.ListBox_LOG = New System.Windows.Forms.ListBox()
        Me.TabPage_Chip = New System.Windows.Forms.TabPage()
        Me.GroupBox_MCU = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button_PrgProg = New System.Windows.Forms.Button()
        Me.Button_PrgBoot = New System.Windows.Forms.Button()
        Me.CheckBox_StartApp = New System.Windows.Forms.RadioButton()
        Me.CheckBox_GoBoot = New System.Windows.Forms.RadioButton()
        Me.ImageList_Icon = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label_MessCount = New System.Windows.Forms.Label()
        Me.ContextMenu_LOG = New System.Windows.Forms.ContextMenu()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusPanelLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnClientBuffFree = New System.Windows.Forms.CheckBox()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbPref = New System.Windows.Forms.ToolStripButton()
        Me.tsbChip = New System.Windows.Forms.ToolStripButton()
        Me.tsbAnalizer = New System.Windows.Forms.ToolStripButton()
        Me.tsbApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TimerMultiLoadAPP = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip_CRIS = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu_EnableFeaures = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMI_EnableRelocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_AutoLoadAPP = New System.Windows.Forms.ToolStripMenuItem()
        tabPageBoot = New System.Windows.Forms.TabPage()
        tabPageBoot.SuspendLayout()
        Me.GroupBox_NND_Boot.SuspendLayout()
        Me.ContextMenu_CRIS.SuspendLayout()
        Me.GroupBox_FiltrMess.SuspendLayout()
        Me.GroupBox_CAN.SuspendLayout()
        Me.GroupBox_CRIS_NND.SuspendLayout()
        CType(Me.NumericUpDown_NND, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_LOG.SuspendLayout()
        Me.TabPage_Chip.SuspendLayout()
        Me.GroupBox_MCU.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenu_EnableFeaures.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPage_Boot
        '
        tabPageBoot.Controls.Add(Me.GroupBox_NND_Boot)
        tabPageBoot.Controls.Add(Me.ComboBox_ModelCheck)
        tabPageBoot.ImageIndex = 1
        tabPageBoot.Location = New System.Drawing.Point(4, 24)
        tabPageBoot.Name = "TabPage_Boot"
        tabPageBoot.Size = New System.Drawing.Size(136, 268)
        tabPageBoot.TabIndex = 3
        tabPageBoot.UseVisualStyleBackColor = True
        '
        'GroupBox_NND_Boot
        '
        Me.GroupBox_NND_Boot.Controls.Add(Me.Button_StopMultiLoad)
        Me.GroupBox_NND_Boot.Controls.Add(Me.Button_LoadCheckedNND)
        Me.GroupBox_NND_Boot.Controls.Add(Me.Button_LoadSelectNND)
        Me.GroupBox_NND_Boot.Controls.Add(Me.Button_LoadAllNND)
        Me.GroupBox_NND_Boot.Controls.Add(Me.CheckBox_KeepBoot)
        Me.GroupBox_NND_Boot.Controls.Add(Me.CheckBox_BootDeveloper)
        Me.GroupBox_NND_Boot.Controls.Add(Me.CheckBox_BootEEPROM)
        Me.GroupBox_NND_Boot.Location = New System.Drawing.Point(4, 0)
        Me.GroupBox_NND_Boot.Name = "GroupBox_NND_Boot"
        Me.GroupBox_NND_Boot.Size = New System.Drawing.Size(127, 209)
        Me.GroupBox_NND_Boot.TabIndex = 0
        Me.GroupBox_NND_Boot.TabStop = False
        Me.GroupBox_NND_Boot.Text = "Boot all NND"
        '
        'Button_StopMultiLoad
        '
        Me.Button_StopMultiLoad.Enabled = False
        Me.Button_StopMultiLoad.Location = New System.Drawing.Point(10, 178)
        Me.Button_StopMultiLoad.Name = "Button_StopMultiLoad"
        Me.Button_StopMultiLoad.Size = New System.Drawing.Size(111, 27)
        Me.Button_StopMultiLoad.TabIndex = 6
        Me.Button_StopMultiLoad.Text = "Stop multi-load"
        Me.Button_StopMultiLoad.UseVisualStyleBackColor = True
        '
        'Button_LoadCheckedNND
        '
        Me.Button_LoadCheckedNND.Location = New System.Drawing.Point(10, 112)
        Me.Button_LoadCheckedNND.Name = "Button_LoadCheckedNND"
        Me.Button_LoadCheckedNND.Size = New System.Drawing.Size(111, 27)
        Me.Button_LoadCheckedNND.TabIndex = 5
        Me.Button_LoadCheckedNND.Text = "Load checked NND"
        Me.Button_LoadCheckedNND.UseVisualStyleBackColor = True
        '
        'Button_LoadSelectNND
        '
        Me.Button_LoadSelectNND.Location = New System.Drawing.Point(10, 145)
        Me.Button_LoadSelectNND.Name = "Button_LoadSelectNND"
        Me.Button_LoadSelectNND.Size = New System.Drawing.Size(111, 27)
        Me.Button_LoadSelectNND.TabIndex = 5
        Me.Button_LoadSelectNND.Text = "Load selected NND"
        Me.Button_LoadSelectNND.UseVisualStyleBackColor = True
        '
        'Button_LoadAllNND
        '
        Me.Button_LoadAllNND.Location = New System.Drawing.Point(10, 79)
        Me.Button_LoadAllNND.Name = "Button_LoadAllNND"
        Me.Button_LoadAllNND.Size = New System.Drawing.Size(111, 27)
        Me.Button_LoadAllNND.TabIndex = 4
        Me.Button_LoadAllNND.Text = "Load all NND"
        Me.Button_LoadAllNND.UseVisualStyleBackColor = True
        '
        'CheckBox_KeepBoot
        '
        Me.CheckBox_KeepBoot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_KeepBoot.Location = New System.Drawing.Point(6, 59)
        Me.CheckBox_KeepBoot.Name = "CheckBox_KeepBoot"
        Me.CheckBox_KeepBoot.Size = New System.Drawing.Size(86, 14)
        Me.CheckBox_KeepBoot.TabIndex = 3
        Me.CheckBox_KeepBoot.Text = "Keep Boot"
        '
        'CheckBox_BootDeveloper
        '
        Me.CheckBox_BootDeveloper.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_BootDeveloper.Location = New System.Drawing.Point(6, 39)
        Me.CheckBox_BootDeveloper.Name = "CheckBox_BootDeveloper"
        Me.CheckBox_BootDeveloper.Size = New System.Drawing.Size(86, 14)
        Me.CheckBox_BootDeveloper.TabIndex = 2
        Me.CheckBox_BootDeveloper.Text = "Developer"
        '
        'CheckBox_BootEEPROM
        '
        Me.CheckBox_BootEEPROM.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_BootEEPROM.Location = New System.Drawing.Point(6, 19)
        Me.CheckBox_BootEEPROM.Name = "CheckBox_BootEEPROM"
        Me.CheckBox_BootEEPROM.Size = New System.Drawing.Size(95, 14)
        Me.CheckBox_BootEEPROM.TabIndex = 1
        Me.CheckBox_BootEEPROM.Text = " via EEPROM"
        '
        'ComboBox_ModelCheck
        '
        Me.ComboBox_ModelCheck.Location = New System.Drawing.Point(0, 207)
        Me.ComboBox_ModelCheck.Name = "ComboBox_ModelCheck"
        Me.ComboBox_ModelCheck.Size = New System.Drawing.Size(136, 21)
        Me.ComboBox_ModelCheck.TabIndex = 38
        Me.ComboBox_ModelCheck.Text = "ComboBox_ModelCheck"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File, Me.MenuItem_Tools, Me.MenuItem_Help, Me.MenuItem_Exit})
        '
        'MenuItem_File
        '
        Me.MenuItem_File.Index = 0
        Me.MenuItem_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuApplication, Me.MenuItem1, Me.menuitemVOBJ_Info, Me.miFirmwarePack, Me.mnuOpenNNDdir, Me.MenuItem2, Me.mnuExit})
        Me.MenuItem_File.Text = "File"
        '
        'mnuApplication
        '
        Me.mnuApplication.Index = 0
        Me.mnuApplication.Text = "Application ..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'menuitemVOBJ_Info
        '
        Me.menuitemVOBJ_Info.Index = 2
        Me.menuitemVOBJ_Info.Text = "Save OBJ Info ..."
        '
        'miFirmwarePack
        '
        Me.miFirmwarePack.Index = 3
        Me.miFirmwarePack.Text = "Create firmware pack ..."
        '
        'mnuOpenNNDdir
        '
        Me.mnuOpenNNDdir.Index = 4
        Me.mnuOpenNNDdir.Text = "Open NND directory ..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 6
        Me.mnuExit.Text = "Exit"
        '
        'MenuItem_Tools
        '
        Me.MenuItem_Tools.Index = 1
        Me.MenuItem_Tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Analizer, Me.MenuItem_RemoteUpdate, Me.MenuItem_Chip, Me.MenuItem_OBJ, Me.MenuItem_Messages, Me.MenuItem_SetTime, Me.MenuItem_Port})
        Me.MenuItem_Tools.Text = "#"
        '
        'MenuItem_Analizer
        '
        Me.MenuItem_Analizer.Index = 0
        Me.MenuItem_Analizer.Text = "Analizer ..."
        '
        'MenuItem_RemoteUpdate
        '
        Me.MenuItem_RemoteUpdate.Index = 1
        Me.MenuItem_RemoteUpdate.Text = "Remote Update ..."
        '
        'MenuItem_Chip
        '
        Me.MenuItem_Chip.Index = 2
        Me.MenuItem_Chip.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_ChipMode, Me.MenuItem_ChipInit, Me.MenuItem_ChipPrg})
        Me.MenuItem_Chip.Text = "Chip"
        Me.MenuItem_Chip.Visible = False
        '
        'MenuItem_ChipMode
        '
        Me.MenuItem_ChipMode.Index = 0
        Me.MenuItem_ChipMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_ChipModeISP, Me.MenuItem_ChipModeSmart})
        Me.MenuItem_ChipMode.Text = "Mode"
        '
        'MenuItem_ChipModeISP
        '
        Me.MenuItem_ChipModeISP.Index = 0
        Me.MenuItem_ChipModeISP.Text = "ISP"
        '
        'MenuItem_ChipModeSmart
        '
        Me.MenuItem_ChipModeSmart.Index = 1
        Me.MenuItem_ChipModeSmart.Text = "Smart"
        '
        'MenuItem_ChipInit
        '
        Me.MenuItem_ChipInit.Index = 1
        Me.MenuItem_ChipInit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_ChipInitNew, Me.MenuItem_ChipInitClear})
        Me.MenuItem_ChipInit.Text = "Init"
        '
        'MenuItem_ChipInitNew
        '
        Me.MenuItem_ChipInitNew.Index = 0
        Me.MenuItem_ChipInitNew.Text = "New"
        '
        'MenuItem_ChipInitClear
        '
        Me.MenuItem_ChipInitClear.Index = 1
        Me.MenuItem_ChipInitClear.Text = "Clear"
        '
        'MenuItem_ChipPrg
        '
        Me.MenuItem_ChipPrg.Index = 2
        Me.MenuItem_ChipPrg.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_ChipPrgBoot, Me.MenuItem_ChipPrgFlash, Me.MenuItem_ChipPrgEEPROM, Me.MenuItem_ChipPrgXAF, Me.MenuItem_ChipPrgI2C})
        Me.MenuItem_ChipPrg.Text = "Programm"
        '
        'MenuItem_ChipPrgBoot
        '
        Me.MenuItem_ChipPrgBoot.Index = 0
        Me.MenuItem_ChipPrgBoot.Text = "Boot"
        '
        'MenuItem_ChipPrgFlash
        '
        Me.MenuItem_ChipPrgFlash.Index = 1
        Me.MenuItem_ChipPrgFlash.Text = "Flash"
        '
        'MenuItem_ChipPrgEEPROM
        '
        Me.MenuItem_ChipPrgEEPROM.Index = 2
        Me.MenuItem_ChipPrgEEPROM.Text = "EEPROM"
        '
        'MenuItem_ChipPrgXAF
        '
        Me.MenuItem_ChipPrgXAF.Index = 3
        Me.MenuItem_ChipPrgXAF.Text = "XAF"
        '
        'MenuItem_ChipPrgI2C
        '
        Me.MenuItem_ChipPrgI2C.Index = 4
        Me.MenuItem_ChipPrgI2C.Text = "I2C"
        '
        'MenuItem_OBJ
        '
        Me.MenuItem_OBJ.Index = 3
        Me.MenuItem_OBJ.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuObjectCloseAll, Me.mnuObjectSavePos, Me.mnuObjectLoadPos, Me.mnuObjectEnableFeatures})
        Me.MenuItem_OBJ.Text = "OBJ"
        '
        'mnuObjectCloseAll
        '
        Me.mnuObjectCloseAll.Index = 0
        Me.mnuObjectCloseAll.Text = "Close All"
        '
        'mnuObjectSavePos
        '
        Me.mnuObjectSavePos.Index = 1
        Me.mnuObjectSavePos.Text = "Save Positions ..."
        '
        'mnuObjectLoadPos
        '
        Me.mnuObjectLoadPos.Index = 2
        Me.mnuObjectLoadPos.Text = "Load Positions ..."
        '
        'mnuObjectEnableFeatures
        '
        Me.mnuObjectEnableFeatures.Index = 3
        Me.mnuObjectEnableFeatures.Text = "Disable features"
        '
        'MenuItem_Messages
        '
        Me.MenuItem_Messages.Index = 4
        Me.MenuItem_Messages.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_APP, Me.MenuItemm_Mess_Send, Me.MenuItem_Demo})
        Me.MenuItem_Messages.Text = "Message"
        '
        'MenuItem_APP
        '
        Me.MenuItem_APP.Enabled = False
        Me.MenuItem_APP.Index = 0
        Me.MenuItem_APP.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Mess_JmpAdr, Me.MenuItemm_Mess_ErrApp})
        Me.MenuItem_APP.Text = "Application"
        '
        'MenuItem_Mess_JmpAdr
        '
        Me.MenuItem_Mess_JmpAdr.Index = 0
        Me.MenuItem_Mess_JmpAdr.Text = "Start"
        '
        'MenuItemm_Mess_ErrApp
        '
        Me.MenuItemm_Mess_ErrApp.Index = 1
        Me.MenuItemm_Mess_ErrApp.Text = "Erase"
        '
        'MenuItemm_Mess_Send
        '
        Me.MenuItemm_Mess_Send.Enabled = False
        Me.MenuItemm_Mess_Send.Index = 1
        Me.MenuItemm_Mess_Send.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Mess_Send_ClearAllCross, Me.MenuItem_Mess_Send_FirmwareUpgrade})
        Me.MenuItemm_Mess_Send.Text = "Send"
        '
        'MenuItem_Mess_Send_ClearAllCross
        '
        Me.MenuItem_Mess_Send_ClearAllCross.Index = 0
        Me.MenuItem_Mess_Send_ClearAllCross.Text = "Clear All Cross"
        '
        'MenuItem_Mess_Send_FirmwareUpgrade
        '
        Me.MenuItem_Mess_Send_FirmwareUpgrade.Index = 1
        Me.MenuItem_Mess_Send_FirmwareUpgrade.Text = "Firmware Upgrade"
        '
        'MenuItem_Demo
        '
        Me.MenuItem_Demo.Index = 2
        Me.MenuItem_Demo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_DemoAddNND, Me.MenuItemDemo_RemoveNND})
        Me.MenuItem_Demo.Text = "Demo"
        '
        'MenuItem_DemoAddNND
        '
        Me.MenuItem_DemoAddNND.Index = 0
        Me.MenuItem_DemoAddNND.Text = "Add       NND #xx"
        '
        'MenuItemDemo_RemoveNND
        '
        Me.MenuItemDemo_RemoveNND.Index = 1
        Me.MenuItemDemo_RemoveNND.Text = "Remove NND#xx"
        '
        'MenuItem_SetTime
        '
        Me.MenuItem_SetTime.Index = 5
        Me.MenuItem_SetTime.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_SetTimeUTC, Me.MenuItem_SetTimeSYS, Me.MenuItem_SetTimeAPP})
        Me.MenuItem_SetTime.Text = "Set Time"
        '
        'MenuItem_SetTimeUTC
        '
        Me.MenuItem_SetTimeUTC.Index = 0
        Me.MenuItem_SetTimeUTC.Tag = "UTC"
        Me.MenuItem_SetTimeUTC.Text = "UTC"
        '
        'MenuItem_SetTimeSYS
        '
        Me.MenuItem_SetTimeSYS.Index = 1
        Me.MenuItem_SetTimeSYS.Tag = "SYS"
        Me.MenuItem_SetTimeSYS.Text = "Local (SYS)"
        '
        'MenuItem_SetTimeAPP
        '
        Me.MenuItem_SetTimeAPP.Index = 2
        Me.MenuItem_SetTimeAPP.Tag = "APP"
        Me.MenuItem_SetTimeAPP.Text = "Local (APP)"
        '
        'MenuItem_Port
        '
        Me.MenuItem_Port.Index = 6
        Me.MenuItem_Port.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Port10002, Me.MenuItem_Port10012, Me.MenuItem_Port10022, Me.MenuItem_Port10032})
        Me.MenuItem_Port.Text = "Port"
        '
        'MenuItem_Port10002
        '
        Me.MenuItem_Port10002.Index = 0
        Me.MenuItem_Port10002.RadioCheck = True
        Me.MenuItem_Port10002.Text = "10002"
        '
        'MenuItem_Port10012
        '
        Me.MenuItem_Port10012.Index = 1
        Me.MenuItem_Port10012.RadioCheck = True
        Me.MenuItem_Port10012.Text = "10012"
        '
        'MenuItem_Port10022
        '
        Me.MenuItem_Port10022.Index = 2
        Me.MenuItem_Port10022.RadioCheck = True
        Me.MenuItem_Port10022.Text = "10022"
        '
        'MenuItem_Port10032
        '
        Me.MenuItem_Port10032.Index = 3
        Me.MenuItem_Port10032.Text = "10032"
        '
        'MenuItem_Help
        '
        Me.MenuItem_Help.Index = 2
        Me.MenuItem_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout, Me.mnuHelp})
        Me.MenuItem_Help.Text = "?"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "About ..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
        Me.mnuHelp.Text = "Help [F1]"
        '
        'MenuItem_Exit
        '
        Me.MenuItem_Exit.Index = 3
        Me.MenuItem_Exit.Text = "X "
        '
        'sortAllObj
        '
        Me.sortAllObj.Index = -1
        Me.sortAllObj.Text = ""
        '
        'CheckedListBox_NND
        '
        Me.CheckedListBox_NND.ContextMenu = Me.ContextMenu_NND
        Me.CheckedListBox_NND.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.CheckedListBox_NND.Location = New System.Drawing.Point(2, 189)
        Me.CheckedListBox_NND.Name = "CheckedListBox_NND"
        Me.CheckedListBox_NND.Size = New System.Drawing.Size(136, 20)
        Me.CheckedListBox_NND.TabIndex = 22
        '
        'ComboBox_CRIS
        '
        Me.ComboBox_CRIS.ContextMenuStrip = Me.ContextMenu_CRIS
        Me.ComboBox_CRIS.DropDownHeight = 220
        Me.ComboBox_CRIS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox_CRIS.IntegralHeight = False
        Me.ComboBox_CRIS.Location = New System.Drawing.Point(6, 16)
        Me.ComboBox_CRIS.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox_CRIS.Name = "ComboBox_CRIS"
        Me.ComboBox_CRIS.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox_CRIS.TabIndex = 24
        Me.ToolTip_CRIS.SetToolTip(Me.ComboBox_CRIS, "check")
        '
        'ContextMenu_CRIS
        '
        Me.ContextMenu_CRIS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMenuItem_PathAPP, Me.TSComboBox_MCU})
        Me.ContextMenu_CRIS.Name = "ContextMenu_CRIS"
        Me.ContextMenu_CRIS.ShowImageMargin = False
        Me.ContextMenu_CRIS.Size = New System.Drawing.Size(157, 53)
        '
        'TSMenuItem_PathAPP
        '
        Me.TSMenuItem_PathAPP.Name = "TSMenuItem_PathAPP"
        Me.TSMenuItem_PathAPP.Size = New System.Drawing.Size(156, 22)
        Me.TSMenuItem_PathAPP.Text = "Change APP path"
        '
        'TSComboBox_MCU
        '
        Me.TSComboBox_MCU.DropDownWidth = 300
        Me.TSComboBox_MCU.Items.AddRange(New Object() {"STM32F103CB — МТК-11 (TypeB)", "STM32F103RC — МТВ-128 ", "STM32F2xxxE — ТБК (TypeR)", "STM32F2xxxG — МТК-12 (TypeC), ТБК (TypeR2)", "STM32F4xxxG — КК", "STM32F42xxG — КЦ", "STM32H7xxxI — TypeD, TypeDL"})
        Me.TSComboBox_MCU.MergeIndex = 1
        Me.TSComboBox_MCU.Name = "TSComboBox_MCU"
        Me.TSComboBox_MCU.Size = New System.Drawing.Size(121, BUTTON_SIZE)
        '
        'CheckBox_AllCAN
        '
        Me.CheckBox_AllCAN.Enabled = False
        Me.CheckBox_AllCAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_AllCAN.Location = New System.Drawing.Point(10, 14)
        Me.CheckBox_AllCAN.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox_AllCAN.Name = "CheckBox_AllCAN"
        Me.CheckBox_AllCAN.Size = New System.Drawing.Size(38, 14)
        Me.CheckBox_AllCAN.TabIndex = 25
        Me.CheckBox_AllCAN.Text = "All"
        '
        'ComboBox_SelCAN
        '
        Me.ComboBox_SelCAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox_SelCAN.Location = New System.Drawing.Point(48, 10)
        Me.ComboBox_SelCAN.Name = "ComboBox_SelCAN"
        Me.ComboBox_SelCAN.Size = New System.Drawing.Size(42, 21)
        Me.ComboBox_SelCAN.TabIndex = 26
        '
        'GroupBox_FiltrMess
        '
        Me.GroupBox_FiltrMess.Controls.Add(Me.CheckBox_FiltrOBJ)
        Me.GroupBox_FiltrMess.Controls.Add(Me.ComboBox_FiltrMess)
        Me.GroupBox_FiltrMess.Controls.Add(Me.CheckBox_FiltrCRIS)
        Me.GroupBox_FiltrMess.Controls.Add(Me.CheckBox_FiltrNND)
        Me.GroupBox_FiltrMess.Controls.Add(Me.CheckBox_FiltrCAN)
        Me.GroupBox_FiltrMess.Enabled = False
        Me.GroupBox_FiltrMess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_FiltrMess.Location = New System.Drawing.Point(-2, 22)
        Me.GroupBox_FiltrMess.Name = "GroupBox_FiltrMess"
        Me.GroupBox_FiltrMess.Size = New System.Drawing.Size(122, 84)
        Me.GroupBox_FiltrMess.TabIndex = 31
        Me.GroupBox_FiltrMess.TabStop = False
        Me.GroupBox_FiltrMess.Text = ".    Filter Messages"
        '
        'CheckBox_FiltrOBJ
        '
        Me.CheckBox_FiltrOBJ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_FiltrOBJ.Location = New System.Drawing.Point(60, 40)
        Me.CheckBox_FiltrOBJ.Name = "CheckBox_FiltrOBJ"
        Me.CheckBox_FiltrOBJ.Size = New System.Drawing.Size(52, 16)
        Me.CheckBox_FiltrOBJ.TabIndex = 34
        Me.CheckBox_FiltrOBJ.Text = "OBJ"
        '
        'ComboBox_FiltrMess
        '
        Me.ComboBox_FiltrMess.Location = New System.Drawing.Point(6, 56)
        Me.ComboBox_FiltrMess.Name = "ComboBox_FiltrMess"
        Me.ComboBox_FiltrMess.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox_FiltrMess.TabIndex = 2
        '
        'CheckBox_FiltrCRIS
        '
        Me.CheckBox_FiltrCRIS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_FiltrCRIS.Location = New System.Drawing.Point(60, 20)
        Me.CheckBox_FiltrCRIS.Name = "CheckBox_FiltrCRIS"
        Me.CheckBox_FiltrCRIS.Size = New System.Drawing.Size(50, 16)
        Me.CheckBox_FiltrCRIS.TabIndex = 1
        Me.CheckBox_FiltrCRIS.Text = "CRIS"
        '
        'CheckBox_FiltrNND
        '
        Me.CheckBox_FiltrNND.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_FiltrNND.Location = New System.Drawing.Point(8, 40)
        Me.CheckBox_FiltrNND.Name = "CheckBox_FiltrNND"
        Me.CheckBox_FiltrNND.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox_FiltrNND.TabIndex = 0
        Me.CheckBox_FiltrNND.Text = "NND"
        '
        'CheckBox_FiltrCAN
        '
        Me.CheckBox_FiltrCAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_FiltrCAN.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox_FiltrCAN.Name = "CheckBox_FiltrCAN"
        Me.CheckBox_FiltrCAN.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox_FiltrCAN.TabIndex = 33
        Me.CheckBox_FiltrCAN.Text = "CAN"
        '
        'CheckBox_FiltrLOG
        '
        Me.CheckBox_FiltrLOG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_FiltrLOG.Location = New System.Drawing.Point(3, 22)
        Me.CheckBox_FiltrLOG.Name = "CheckBox_FiltrLOG"
        Me.CheckBox_FiltrLOG.Size = New System.Drawing.Size(16, 16)
        Me.CheckBox_FiltrLOG.TabIndex = 23
        '
        'CheckBox_ViewMess
        '
        Me.CheckBox_ViewMess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_ViewMess.Location = New System.Drawing.Point(3, 4)
        Me.CheckBox_ViewMess.Name = "CheckBox_ViewMess"
        Me.CheckBox_ViewMess.Size = New System.Drawing.Size(104, 16)
        Me.CheckBox_ViewMess.TabIndex = 30
        Me.CheckBox_ViewMess.Text = "View Messages"
        '
        'GroupBox_CAN
        '
        Me.GroupBox_CAN.Controls.Add(Me.Button_CAN_FORM)
        Me.GroupBox_CAN.Controls.Add(Me.CheckBox_AllCAN)
        Me.GroupBox_CAN.Controls.Add(Me.ComboBox_SelCAN)
        Me.GroupBox_CAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_CAN.Location = New System.Drawing.Point(4, 50)
        Me.GroupBox_CAN.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox_CAN.Name = "GroupBox_CAN"
        Me.GroupBox_CAN.Size = New System.Drawing.Size(124, 35)
        Me.GroupBox_CAN.TabIndex = 33
        Me.GroupBox_CAN.TabStop = False
        Me.GroupBox_CAN.Text = "CAN"
        '
        'Button_CAN_FORM
        '
        Me.Button_CAN_FORM.Enabled = False
        Me.Button_CAN_FORM.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_CAN_FORM.Location = New System.Drawing.Point(96, 11)
        Me.Button_CAN_FORM.Name = "Button_CAN_FORM"
        Me.Button_CAN_FORM.Size = New System.Drawing.Size(22, 20)
        Me.Button_CAN_FORM.TabIndex = 27
        Me.Button_CAN_FORM.Text = "..."
        '
        'GroupBox_CRIS_NND
        '
        Me.GroupBox_CRIS_NND.Controls.Add(Me.Label_DeviceCounter)
        Me.GroupBox_CRIS_NND.Controls.Add(Me.CheckBox_All)
        Me.GroupBox_CRIS_NND.Controls.Add(Me.Label_ChipMode)
        Me.GroupBox_CRIS_NND.Controls.Add(Me.NumericUpDown_NND)
        Me.GroupBox_CRIS_NND.Controls.Add(Me.ComboBox_NND)
        Me.GroupBox_CRIS_NND.Controls.Add(Me.ComboBox_CRIS)
        Me.GroupBox_CRIS_NND.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_CRIS_NND.Location = New System.Drawing.Point(4, 85)
        Me.GroupBox_CRIS_NND.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox_CRIS_NND.Name = "GroupBox_CRIS_NND"
        Me.GroupBox_CRIS_NND.Size = New System.Drawing.Size(122, 78)
        Me.GroupBox_CRIS_NND.TabIndex = 36
        Me.GroupBox_CRIS_NND.TabStop = False
        Me.GroupBox_CRIS_NND.Text = "CRIS , NND"
        '
        'Label_DeviceCounter
        '
        Me.Label_DeviceCounter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label_DeviceCounter.Location = New System.Drawing.Point(74, 61)
        Me.Label_DeviceCounter.Name = "Label_DeviceCounter"
        Me.Label_DeviceCounter.Size = New System.Drawing.Size(22, 14)
        Me.Label_DeviceCounter.TabIndex = 25
        Me.Label_DeviceCounter.Visible = False
        '
        'CheckBox_All
        '
        Me.CheckBox_All.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_All.Location = New System.Drawing.Point(6, 60)
        Me.CheckBox_All.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox_All.Name = "CheckBox_All"
        Me.CheckBox_All.Size = New System.Drawing.Size(36, 16)
        Me.CheckBox_All.TabIndex = 27
        Me.CheckBox_All.Text = "All"
        Me.CheckBox_All.Visible = False
        '
        'Label_ChipMode
        '
        Me.Label_ChipMode.Enabled = False
        Me.Label_ChipMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label_ChipMode.Location = New System.Drawing.Point(84, 42)
        Me.Label_ChipMode.Name = "Label_ChipMode"
        Me.Label_ChipMode.Size = New System.Drawing.Size(36, 16)
        Me.Label_ChipMode.TabIndex = 6
        Me.Label_ChipMode.Text = "none"
        '
        'NumericUpDown_NND
        '
        Me.NumericUpDown_NND.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NumericUpDown_NND.Enabled = False
        Me.NumericUpDown_NND.Font = New System.Drawing.Font("Arial Narrow", 13.0!)
        Me.NumericUpDown_NND.Hexadecimal = True
        Me.NumericUpDown_NND.Location = New System.Drawing.Point(46, 39)
        Me.NumericUpDown_NND.Margin = New System.Windows.Forms.Padding(0)
        Me.NumericUpDown_NND.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDown_NND.Minimum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDown_NND.Name = "NumericUpDown_NND"
        Me.NumericUpDown_NND.ReadOnly = True
        Me.NumericUpDown_NND.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumericUpDown_NND.Size = New System.Drawing.Size(36, BUTTON_SIZE)
        Me.NumericUpDown_NND.TabIndex = 3
        Me.NumericUpDown_NND.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_NND.Value = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'ComboBox_NND
        '
        Me.ComboBox_NND.DropDownHeight = 450
        Me.ComboBox_NND.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox_NND.IntegralHeight = False
        Me.ComboBox_NND.Location = New System.Drawing.Point(6, 39)
        Me.ComboBox_NND.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox_NND.Name = "ComboBox_NND"
        Me.ComboBox_NND.Size = New System.Drawing.Size(42, 21)
        Me.ComboBox_NND.TabIndex = 37
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage_OBJ)
        Me.TabControl1.Controls.Add(Me.TabPage_LOG)
        Me.TabControl1.Controls.Add(tabPageBoot)
        Me.TabControl1.Controls.Add(Me.TabPage_Chip)
        Me.TabControl1.ImageList = Me.ImageList_Icon
        Me.TabControl1.ItemSize = New System.Drawing.Size(34, 20)
        Me.TabControl1.Location = New System.Drawing.Point(0, 244)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(144, 296)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 37
        '
        'TabPage_OBJ
        '
        Me.TabPage_OBJ.ImageIndex = 2
        Me.TabPage_OBJ.Location = New System.Drawing.Point(4, 24)
        Me.TabPage_OBJ.Name = "TabPage_OBJ"
        Me.TabPage_OBJ.Size = New System.Drawing.Size(136, 268)
        Me.TabPage_OBJ.TabIndex = 0
        Me.TabPage_OBJ.UseVisualStyleBackColor = True
        '
        'TabPage_LOG
        '
        Me.TabPage_LOG.Controls.Add(Me.CheckBox_FiltrLOG)
        Me.TabPage_LOG.Controls.Add(Me.GroupBox_FiltrMess)
        Me.TabPage_LOG.Controls.Add(Me.CheckBox_ViewMess)
        Me.TabPage_LOG.Controls.Add(Me.ListBox_LOG)
        Me.TabPage_LOG.ImageIndex = 3
        Me.TabPage_LOG.Location = New System.Drawing.Point(4, 24)
        Me.TabPage_LOG.Name = "TabPage_LOG"
        Me.TabPage_LOG.Size = New System.Drawing.Size(136, 268)
        Me.TabPage_LOG.TabIndex = 2
        Me.TabPage_LOG.UseVisualStyleBackColor = True
        '
        'ListBox_LOG
        '
        Me.ListBox_LOG.Location = New System.Drawing.Point(4, 114)
        Me.ListBox_LOG.Name = "ListBox_LOG"
        Me.ListBox_LOG.Size = New System.Drawing.Size(116, 30)
        Me.ListBox_LOG.TabIndex = 38
        '
        'TabPage_Chip
        '
        Me.TabPage_Chip.Controls.Add(Me.GroupBox_MCU)
        Me.TabPage_Chip.ImageIndex = 0
        Me.TabPage_Chip.Location = New System.Drawing.Point(4, 24)
        Me.TabPage_Chip.Name = "TabPage_Chip"
        Me.TabPage_Chip.Size = New System.Drawing.Size(136, 268)
        Me.TabPage_Chip.TabIndex = 1
        Me.TabPage_Chip.UseVisualStyleBackColor = True
        '
        'GroupBox_MCU
        '
        Me.GroupBox_MCU.Controls.Add(Me.CheckBox1)
        Me.GroupBox_MCU.Controls.Add(Me.Button_PrgProg)
        Me.GroupBox_MCU.Controls.Add(Me.Button_PrgBoot)
        Me.GroupBox_MCU.Controls.Add(Me.CheckBox_StartApp)
        Me.GroupBox_MCU.Controls.Add(Me.CheckBox_GoBoot)
        Me.GroupBox_MCU.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_MCU.Location = New System.Drawing.Point(0, 2)
        Me.GroupBox_MCU.Name = "GroupBox_MCU"
        Me.GroupBox_MCU.Size = New System.Drawing.Size(124, 102)
        Me.GroupBox_MCU.TabIndex = 27
        Me.GroupBox_MCU.TabStop = False
        Me.GroupBox_MCU.Text = "MCU"
        Me.GroupBox_MCU.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(8, 32)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(108, 16)
        Me.CheckBox1.TabIndex = 30
        Me.CheckBox1.Text = "Start Application"
        Me.CheckBox1.Visible = False
        '
        'Button_PrgProg
        '
        Me.Button_PrgProg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PrgProg.Location = New System.Drawing.Point(8, 50)
        Me.Button_PrgProg.Name = "Button_PrgProg"
        Me.Button_PrgProg.Size = New System.Drawing.Size(110, 24)
        Me.Button_PrgProg.TabIndex = 0
        Me.Button_PrgProg.Text = "Load APP"
        '
        'Button_PrgBoot
        '
        Me.Button_PrgBoot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PrgBoot.Location = New System.Drawing.Point(8, 72)
        Me.Button_PrgBoot.Name = "Button_PrgBoot"
        Me.Button_PrgBoot.Size = New System.Drawing.Size(110, 24)
        Me.Button_PrgBoot.TabIndex = 28
        Me.Button_PrgBoot.Text = "Update BOOT"
        '
        'CheckBox_StartApp
        '
        Me.CheckBox_StartApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_StartApp.Location = New System.Drawing.Point(6, 16)
        Me.CheckBox_StartApp.Name = "CheckBox_StartApp"
        Me.CheckBox_StartApp.Size = New System.Drawing.Size(42, 12)
        Me.CheckBox_StartApp.TabIndex = 29
        Me.CheckBox_StartApp.Text = "APP"
        '
        'CheckBox_GoBoot
        '
        Me.CheckBox_GoBoot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_GoBoot.Location = New System.Drawing.Point(62, 16)
        Me.CheckBox_GoBoot.Name = "CheckBox_GoBoot"
        Me.CheckBox_GoBoot.Size = New System.Drawing.Size(52, 12)
        Me.CheckBox_GoBoot.TabIndex = 29
        Me.CheckBox_GoBoot.Text = "BOOT"
        '
        'ImageList_Icon
        '
        Me.ImageList_Icon.ImageStream = CType(resources.GetObject("ImageList_Icon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_Icon.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_Icon.Images.SetKeyName(0, "")
        Me.ImageList_Icon.Images.SetKeyName(1, "")
        Me.ImageList_Icon.Images.SetKeyName(2, "")
        Me.ImageList_Icon.Images.SetKeyName(3, "")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Size = New System.Drawing.Size(150, 100)
        Me.SplitContainer1.TabIndex = 0
        '
        'Label_MessCount
        '
        Me.Label_MessCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MessCount.Location = New System.Drawing.Point(10, 163)
        Me.Label_MessCount.Name = "Label_MessCount"
        Me.Label_MessCount.Size = New System.Drawing.Size(110, 15)
        Me.Label_MessCount.TabIndex = 39
        Me.Label_MessCount.Text = "? in sec"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusPanelLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 450)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(199, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 39
        Me.StatusStrip1.Text = "-"
        '
        'StatusPanelLabel
        '
        Me.StatusPanelLabel.Name = "StatusPanelLabel"
        Me.StatusPanelLabel.Size = New System.Drawing.Size(37, 17)
        Me.StatusPanelLabel.Text = "KUKU"
        '
        'btnClientBuffFree
        '
        Me.btnClientBuffFree.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnClientBuffFree.Font = New System.Drawing.Font("Wingdings", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnClientBuffFree.Location = New System.Drawing.Point(112, 163)
        Me.btnClientBuffFree.Margin = New System.Windows.Forms.Padding(0)
        Me.btnClientBuffFree.Name = "btnClientBuffFree"
        Me.btnClientBuffFree.Size = New System.Drawing.Size(14, 14)
        Me.btnClientBuffFree.TabIndex = 41
        Me.btnClientBuffFree.Text = "u"
        Me.btnClientBuffFree.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClientBuffFree.UseVisualStyleBackColor = True
        '
        'tsbOpen
        '
        Me.tsbOpen.AutoSize = False
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbOpen.Image = My.Resources.openHS
        Me.tsbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(24, 24)
        Me.tsbOpen.Text = "Open"
        '
        'tsbSave
        '
        Me.tsbSave.AutoSize = False
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbSave.Image = My.Resources.saveHS
        Me.tsbSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(24, 24)
        Me.tsbSave.Text = "Save"
        '
        'tsbPref
        '
        Me.tsbPref.AutoSize = False
        Me.tsbPref.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPref.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbPref.Image = My.Resources.pref
        Me.tsbPref.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbPref.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPref.Name = "tsbPref"
        Me.tsbPref.Size = New System.Drawing.Size(24, 24)
        Me.tsbPref.Text = "..."
        '
        'tsbChip
        '
        Me.tsbChip.AutoSize = False
        Me.tsbChip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbChip.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbChip.Image = My.Resources.chip
        Me.tsbChip.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbChip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbChip.Name = "tsbChip"
        Me.tsbChip.Size = New System.Drawing.Size(24, 24)
        Me.tsbChip.Text = "Chip"
        '
        'tsbAnalizer
        '
        Me.tsbAnalizer.AutoSize = False
        Me.tsbAnalizer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAnalizer.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbAnalizer.Image = My.Resources.analizer
        Me.tsbAnalizer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAnalizer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAnalizer.Name = "tsbAnalizer"
        Me.tsbAnalizer.Size = New System.Drawing.Size(24, 24)
        Me.tsbAnalizer.Text = "Analizer"
        '
        'tsbApp
        '
        Me.tsbApp.AutoSize = False
        Me.tsbApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbApp.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbApp.Image = My.Resources.verify
        Me.tsbApp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbApp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbApp.Name = "tsbApp"
        Me.tsbApp.Size = New System.Drawing.Size(24, 24)
        Me.tsbApp.Text = "Enable features"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Font = New System.Drawing.Font("Trebuchet MS", 7.875!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpen, Me.tsbSave, Me.tsbPref, Me.tsbChip, Me.tsbAnalizer, Me.tsbApp})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.MaximumSize = New System.Drawing.Size(144, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(144, 24)
        Me.ToolStrip1.TabIndex = 42
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TimerMultiLoadAPP
        '
        Me.TimerMultiLoadAPP.Interval = 500
        '
        'ContextMenu_EnableFeaures
        '
        Me.ContextMenu_EnableFeaures.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_EnableRelocation, Me.TSMI_AutoLoadAPP})
        Me.ContextMenu_EnableFeaures.Name = "ContextMenu_EnableFeaures"
        Me.ContextMenu_EnableFeaures.Size = New System.Drawing.Size(181, 70)
        '
        'TSMI_EnableRelocation
        '
        Me.TSMI_EnableRelocation.Checked = True
        Me.TSMI_EnableRelocation.CheckOnClick = True
        Me.TSMI_EnableRelocation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSMI_EnableRelocation.Name = "TSMI_EnableRelocation"
        Me.TSMI_EnableRelocation.Size = New System.Drawing.Size(180, 22)
        Me.TSMI_EnableRelocation.Text = "Object relocation"
        '
        'TSMI_AutoLoadAPP
        '
        Me.TSMI_AutoLoadAPP.CheckOnClick = True
        Me.TSMI_AutoLoadAPP.Name = "TSMI_AutoLoadAPP"
        Me.TSMI_AutoLoadAPP.Size = New System.Drawing.Size(180, 22)
        Me.TSMI_AutoLoadAPP.Text = "Auto-load APP"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(199, 472)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnClientBuffFree)
        Me.Controls.Add(Me.Label_MessCount)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox_CRIS_NND)
        Me.Controls.Add(Me.GroupBox_CAN)
        Me.Controls.Add(Me.CheckedListBox_NND)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MAIN"
        tabPageBoot.ResumeLayout(False)
        Me.GroupBox_NND_Boot.ResumeLayout(False)
        Me.ContextMenu_CRIS.ResumeLayout(False)
        Me.GroupBox_FiltrMess.ResumeLayout(False)
        Me.GroupBox_CAN.ResumeLayout(False)
        Me.GroupBox_CRIS_NND.ResumeLayout(False)
        CType(Me.NumericUpDown_NND, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_LOG.ResumeLayout(False)
        Me.TabPage_Chip.ResumeLayout(False)
        Me.GroupBox_MCU.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenu_EnableFeaures.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
