Partial Class frmNND
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNND))
        Me.ContextMenuCommon = New System.Windows.Forms.ContextMenu()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChB_OnTop = New System.Windows.Forms.CheckBox()
        Me.ChB_Transparent = New System.Windows.Forms.CheckBox()
        Me.ChB_AutoClose = New System.Windows.Forms.CheckBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.StatusStrip_NND = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar_NND = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel_NND = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabPage_Devices = New System.Windows.Forms.TabPage()
        Me.GroupBox_Devices = New System.Windows.Forms.GroupBox()
        Me.CheckedListBox_Devices = New System.Windows.Forms.CheckedListBox()
        Me.Button_PathBIN = New System.Windows.Forms.Button()
        Me.Label_Device_PathBIN = New System.Windows.Forms.Label()
        Me.Label_Path = New System.Windows.Forms.Label()
        Me.TabPage_BOOT = New System.Windows.Forms.TabPage()
        Me.GroupBox_Boot = New System.Windows.Forms.GroupBox()
        Me.btnGoBoot = New System.Windows.Forms.Button()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.Label_login = New System.Windows.Forms.Label()
        Me.TextBox_Login = New System.Windows.Forms.TextBox()
        Me.chbAutoInit = New System.Windows.Forms.CheckBox()
        Me.tbBootRemark = New System.Windows.Forms.TextBox()
        Me.mtbBootDate02 = New System.Windows.Forms.MaskedTextBox()
        Me.mtbBootDate01 = New System.Windows.Forms.MaskedTextBox()
        Me.mtbBootAppInfo = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBox_BootVer = New System.Windows.Forms.MaskedTextBox()
        Me.mtbBootMN = New System.Windows.Forms.MaskedTextBox()
        Me.mtbBootRevHW = New System.Windows.Forms.MaskedTextBox()
        Me.mtbBootCode = New System.Windows.Forms.MaskedTextBox()
        Me.Label_BootDate2 = New System.Windows.Forms.Label()
        Me.Label_BootDate1 = New System.Windows.Forms.Label()
        Me.Label_BootAppInfo = New System.Windows.Forms.Label()
        Me.Label_BootVer = New System.Windows.Forms.Label()
        Me.mtbBootType = New System.Windows.Forms.MaskedTextBox()
        Me.Label_BootMN = New System.Windows.Forms.Label()
        Me.Label_BootRev = New System.Windows.Forms.Label()
        Me.Label_BootCode = New System.Windows.Forms.Label()
        Me.Label_BootType = New System.Windows.Forms.Label()
        Me.cbBootHW = New System.Windows.Forms.ComboBox()
        Me.btnGoBootAPP = New System.Windows.Forms.Button()
        Me.btnBootEvent = New System.Windows.Forms.Button()
        Me.CheckBox_MakeCRC = New System.Windows.Forms.CheckBox()
        Me.chbKeepBoot = New System.Windows.Forms.CheckBox()
        Me.chbBootDeveloper = New System.Windows.Forms.CheckBox()
        Me.TabPage_ISP = New System.Windows.Forms.TabPage()
        Me.GroupBox_ISP = New System.Windows.Forms.GroupBox()
        Me.DataGrid_XAF = New System.Windows.Forms.DataGrid()
        Me.ComboBox_NND = New System.Windows.Forms.ComboBox()
        Me.ComboBox_CRIS = New System.Windows.Forms.ComboBox()
        Me.Button_MCU_ERASE = New System.Windows.Forms.Button()
        Me.Button_MCU_INIT = New System.Windows.Forms.Button()
        Me.CheckBox_ISP_ON = New System.Windows.Forms.CheckBox()
        Me.TabPage_OBJ = New System.Windows.Forms.TabPage()
        Me.GroupBox_OBJ_Init = New System.Windows.Forms.GroupBox()
        Me.Button_OBJ_Name = New System.Windows.Forms.Button()
        Me.Button_OBJ_PathFile = New System.Windows.Forms.Button()
        Me.Button_OBJ_Save = New System.Windows.Forms.Button()
        Me.Button_OBJ_Load = New System.Windows.Forms.Button()
        Me.TextBox_ALL_OBJ = New System.Windows.Forms.TextBox()
        Me.Label_ALL_OBJ = New System.Windows.Forms.Label()
        Me.TextBox_OBJ_Discription = New System.Windows.Forms.TextBox()
        Me.TextBox_OBJ_Mark = New System.Windows.Forms.TextBox()
        Me.Button_OBJ_Discription = New System.Windows.Forms.Button()
        Me.Button_OBJ_Mark = New System.Windows.Forms.Button()
        Me.TabPage_Common = New System.Windows.Forms.TabPage()
        Me.GroupBox_NND = New System.Windows.Forms.GroupBox()
        Me.TextBox_NND_FLASHUtil = New System.Windows.Forms.TextBox()
        Me.Button_FLASHUtil = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button_PathHASH = New System.Windows.Forms.Button()
        Me.Label_NND_PathHASH = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox_NND_Discription = New System.Windows.Forms.TextBox()
        Me.TextBox_NND_Mark = New System.Windows.Forms.TextBox()
        Me.Button_NND_Discription = New System.Windows.Forms.Button()
        Me.Button_NND_Mark = New System.Windows.Forms.Button()
        Me.Button_PathAPP = New System.Windows.Forms.Button()
        Me.Button_PathBOOT = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label_NND_PathAPP = New System.Windows.Forms.Label()
        Me.Label_NND_PathBOOT = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox_MCU = New System.Windows.Forms.GroupBox()
        Me.Text_NND_Serial = New System.Windows.Forms.TextBox()
        Me.ComboBox_SelectMSU = New System.Windows.Forms.ComboBox()
        Me.Button_ChangeMCU = New System.Windows.Forms.Button()
        Me.Label_MCU_SizeSmartBoot = New System.Windows.Forms.Label()
        Me.Label_MCU_SizeDATA = New System.Windows.Forms.Label()
        Me.Label_MCU_OffsetDATA = New System.Windows.Forms.Label()
        Me.Label_MCU_AdrSmartBoot = New System.Windows.Forms.Label()
        Me.Label_MCU_SizeAPP = New System.Windows.Forms.Label()
        Me.Label_MCU_AdrStartAPP = New System.Windows.Forms.Label()
        Me.Label_MCU_Name = New System.Windows.Forms.Label()
        Me.Label_MCU_Famaly = New System.Windows.Forms.Label()
        Me.Button_ChangePROG = New System.Windows.Forms.Button()
        Me.Label_MCU_Remap = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label_MCU_IAP = New System.Windows.Forms.Label()
        Me.Label_MCU_ISP = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl_NND = New System.Windows.Forms.TabControl()
        Me.TabPageQRScan = New System.Windows.Forms.TabPage()
        Me.Button_Default = New System.Windows.Forms.Button()
        Me.Label_Status = New System.Windows.Forms.Label()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.TextBox_Port = New System.Windows.Forms.TextBox()
        Me.TextBox_IP = New System.Windows.Forms.TextBox()
        Me.btnListen = New System.Windows.Forms.Button()
        Me.ComboBox_SelectDevice = New System.Windows.Forms.ComboBox()
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiMemu = New System.Windows.Forms.ToolStripMenuItem()
        Me.BW_UDPListner = New System.ComponentModel.BackgroundWorker()
        Me.TimerRegistration = New System.Windows.Forms.Timer(Me.components)
        Me.TabPage_Devices.SuspendLayout()
        Me.GroupBox_Devices.SuspendLayout()
        Me.TabPage_BOOT.SuspendLayout()
        Me.GroupBox_Boot.SuspendLayout()
        Me.TabPage_ISP.SuspendLayout()
        Me.GroupBox_ISP.SuspendLayout()
        CType(Me.DataGrid_XAF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_OBJ.SuspendLayout()
        Me.GroupBox_OBJ_Init.SuspendLayout()
        Me.TabPage_Common.SuspendLayout()
        Me.GroupBox_NND.SuspendLayout()
        Me.GroupBox_MCU.SuspendLayout()
        Me.TabControl_NND.SuspendLayout()
        Me.TabPageQRScan.SuspendLayout()
        Me.cmsMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChB_OnTop
        '
        Me.ChB_OnTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_OnTop.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_OnTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChB_OnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChB_OnTop.Location = New System.Drawing.Point(364, 5)
        Me.ChB_OnTop.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_OnTop.Name = "ChB_OnTop"
        Me.ChB_OnTop.Size = New System.Drawing.Size(14, 14)
        Me.ChB_OnTop.TabIndex = 37
        Me.ChB_OnTop.Text = "/"
        Me.ChB_OnTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ChB_OnTop, "On Top")
        Me.ChB_OnTop.UseVisualStyleBackColor = True
        '
        'ChB_Transparent
        '
        Me.ChB_Transparent.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_Transparent.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_Transparent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChB_Transparent.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChB_Transparent.Location = New System.Drawing.Point(350, 5)
        Me.ChB_Transparent.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_Transparent.Name = "ChB_Transparent"
        Me.ChB_Transparent.Size = New System.Drawing.Size(14, 14)
        Me.ChB_Transparent.TabIndex = 38
        Me.ChB_Transparent.Text = "#"
        Me.ChB_Transparent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ChB_Transparent, "Opacity")
        Me.ChB_Transparent.UseVisualStyleBackColor = False
        '
        'ChB_AutoClose
        '
        Me.ChB_AutoClose.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_AutoClose.Font = New System.Drawing.Font("Wingdings", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ChB_AutoClose.Location = New System.Drawing.Point(336, 5)
        Me.ChB_AutoClose.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_AutoClose.Name = "ChB_AutoClose"
        Me.ChB_AutoClose.Size = New System.Drawing.Size(14, 14)
        Me.ChB_AutoClose.TabIndex = 33
        Me.ChB_AutoClose.Text = "u"
        Me.ChB_AutoClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ChB_AutoClose, "No auto close")
        Me.ChB_AutoClose.UseVisualStyleBackColor = True
        '
        'StatusStrip_NND
        '
        Me.StatusStrip_NND.Location = New System.Drawing.Point(0, 319)
        Me.StatusStrip_NND.Name = "StatusStrip_NND"
        Me.StatusStrip_NND.Size = New System.Drawing.Size(400, 22)
        Me.StatusStrip_NND.SizingGrip = False
        Me.StatusStrip_NND.TabIndex = 5
        '
        'ToolStripProgressBar_NND
        '
        Me.ToolStripProgressBar_NND.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar_NND.Name = "ToolStripProgressBar_NND"
        Me.ToolStripProgressBar_NND.Size = New System.Drawing.Size(120, 16)
        Me.ToolStripProgressBar_NND.Visible = False
        '
        'ToolStripStatusLabel_NND
        '
        Me.ToolStripStatusLabel_NND.Name = "ToolStripStatusLabel_NND"
        Me.ToolStripStatusLabel_NND.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage_Devices
        '
        Me.TabPage_Devices.Controls.Add(Me.GroupBox_Devices)
        Me.TabPage_Devices.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Devices.Name = "TabPage_Devices"
        Me.TabPage_Devices.Size = New System.Drawing.Size(382, 274)
        Me.TabPage_Devices.TabIndex = 2
        Me.TabPage_Devices.Text = "Devices"
        Me.TabPage_Devices.UseVisualStyleBackColor = True
        '
        'GroupBox_Devices
        '
        Me.GroupBox_Devices.Controls.Add(Me.CheckedListBox_Devices)
        Me.GroupBox_Devices.Controls.Add(Me.Button_PathBIN)
        Me.GroupBox_Devices.Controls.Add(Me.Label_Device_PathBIN)
        Me.GroupBox_Devices.Controls.Add(Me.Label_Path)
        Me.GroupBox_Devices.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_Devices.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox_Devices.Name = "GroupBox_Devices"
        Me.GroupBox_Devices.Size = New System.Drawing.Size(360, 260)
        Me.GroupBox_Devices.TabIndex = 22
        Me.GroupBox_Devices.TabStop = False
        Me.GroupBox_Devices.Text = "Devices settings"
        '
        'CheckedListBox_Devices
        '
        Me.CheckedListBox_Devices.ColumnWidth = 50
        Me.CheckedListBox_Devices.Location = New System.Drawing.Point(8, 16)
        Me.CheckedListBox_Devices.Name = "CheckedListBox_Devices"
        Me.CheckedListBox_Devices.Size = New System.Drawing.Size(344, 64)
        Me.CheckedListBox_Devices.TabIndex = 0
        '
        'Button_PathBIN
        '
        Me.Button_PathBIN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PathBIN.Location = New System.Drawing.Point(40, 232)
        Me.Button_PathBIN.Name = "Button_PathBIN"
        Me.Button_PathBIN.Size = New System.Drawing.Size(22, 20)
        Me.Button_PathBIN.TabIndex = 21
        Me.Button_PathBIN.Text = "..."
        '
        'Label_Device_PathBIN
        '
        Me.Label_Device_PathBIN.Location = New System.Drawing.Point(64, 232)
        Me.Label_Device_PathBIN.Name = "Label_Device_PathBIN"
        Me.Label_Device_PathBIN.Size = New System.Drawing.Size(292, 14)
        Me.Label_Device_PathBIN.TabIndex = 20
        Me.Label_Device_PathBIN.Text = "-"
        '
        'Label_Path
        '
        Me.Label_Path.Location = New System.Drawing.Point(8, 232)
        Me.Label_Path.Name = "Label_Path"
        Me.Label_Path.Size = New System.Drawing.Size(32, 14)
        Me.Label_Path.TabIndex = 19
        Me.Label_Path.Text = "Path:"
        '
        'TabPage_BOOT
        '
        Me.TabPage_BOOT.Controls.Add(Me.GroupBox_Boot)
        Me.TabPage_BOOT.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_BOOT.Name = "TabPage_BOOT"
        Me.TabPage_BOOT.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_BOOT.Size = New System.Drawing.Size(382, 274)
        Me.TabPage_BOOT.TabIndex = 5
        Me.TabPage_BOOT.Text = "Boot"
        Me.TabPage_BOOT.UseVisualStyleBackColor = True
        '
        'GroupBox_Boot
        '
        Me.GroupBox_Boot.Controls.Add(Me.btnGoBoot)
        Me.GroupBox_Boot.Controls.Add(Me.btnRegister)
        Me.GroupBox_Boot.Controls.Add(Me.Label_login)
        Me.GroupBox_Boot.Controls.Add(Me.TextBox_Login)
        Me.GroupBox_Boot.Controls.Add(Me.chbAutoInit)
        Me.GroupBox_Boot.Controls.Add(Me.tbBootRemark)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootDate02)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootDate01)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootAppInfo)
        Me.GroupBox_Boot.Controls.Add(Me.MaskedTextBox_BootVer)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootMN)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootRevHW)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootCode)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootDate2)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootDate1)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootAppInfo)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootVer)
        Me.GroupBox_Boot.Controls.Add(Me.mtbBootType)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootMN)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootRev)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootCode)
        Me.GroupBox_Boot.Controls.Add(Me.Label_BootType)
        Me.GroupBox_Boot.Controls.Add(Me.cbBootHW)
        Me.GroupBox_Boot.Controls.Add(Me.btnGoBootAPP)
        Me.GroupBox_Boot.Controls.Add(Me.btnBootEvent)
        Me.GroupBox_Boot.Controls.Add(Me.CheckBox_MakeCRC)
        Me.GroupBox_Boot.Controls.Add(Me.chbKeepBoot)
        Me.GroupBox_Boot.Controls.Add(Me.chbBootDeveloper)
        Me.GroupBox_Boot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_Boot.Location = New System.Drawing.Point(7, 4)
        Me.GroupBox_Boot.Name = "GroupBox_Boot"
        Me.GroupBox_Boot.Size = New System.Drawing.Size(368, 266)
        Me.GroupBox_Boot.TabIndex = 3
        Me.GroupBox_Boot.TabStop = False
        Me.GroupBox_Boot.Text = "Boot MCU"
        '
        'btnGoBoot
        '
        Me.btnGoBoot.Location = New System.Drawing.Point(14, 238)
        Me.btnGoBoot.Name = "btnGoBoot"
        Me.btnGoBoot.Size = New System.Drawing.Size(100, 22)
        Me.btnGoBoot.TabIndex = 34
        Me.btnGoBoot.Text = "Go to BOOT [F9]"
        Me.btnGoBoot.UseVisualStyleBackColor = True
        Me.btnGoBoot.Visible = False
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(14, 210)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(100, 22)
        Me.btnRegister.TabIndex = 33
        Me.btnRegister.Text = "Register [F7]"
        Me.btnRegister.UseVisualStyleBackColor = True
        Me.btnRegister.Visible = False
        '
        'Label_login
        '
        Me.Label_login.AutoSize = True
        Me.Label_login.Location = New System.Drawing.Point(11, 85)
        Me.Label_login.Name = "Label_login"
        Me.Label_login.Size = New System.Drawing.Size(36, 13)
        Me.Label_login.TabIndex = 32
        Me.Label_login.Text = "Login:"
        Me.Label_login.Visible = False
        '
        'TextBox_Login
        '
        Me.TextBox_Login.Location = New System.Drawing.Point(14, 101)
        Me.TextBox_Login.Name = "TextBox_Login"
        Me.TextBox_Login.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Login.TabIndex = 31
        Me.TextBox_Login.Visible = False
        '
        'chbAutoInit
        '
        Me.chbAutoInit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbAutoInit.Location = New System.Drawing.Point(14, 147)
        Me.chbAutoInit.Name = "chbAutoInit"
        Me.chbAutoInit.Size = New System.Drawing.Size(86, 14)
        Me.chbAutoInit.TabIndex = 30
        Me.chbAutoInit.Text = "Auto Init"
        '
        'tbBootRemark
        '
        Me.tbBootRemark.BackColor = System.Drawing.SystemColors.Control
        Me.tbBootRemark.Location = New System.Drawing.Point(137, 72)
        Me.tbBootRemark.Multiline = True
        Me.tbBootRemark.Name = "tbBootRemark"
        Me.tbBootRemark.ReadOnly = True
        Me.tbBootRemark.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbBootRemark.Size = New System.Drawing.Size(210, 109)
        Me.tbBootRemark.TabIndex = 29
        '
        'mtbBootDate02
        '
        Me.mtbBootDate02.AsciiOnly = True
        Me.mtbBootDate02.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootDate02.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootDate02.ForeColor = System.Drawing.SystemColors.GrayText
        Me.mtbBootDate02.Location = New System.Drawing.Point(296, 238)
        Me.mtbBootDate02.Mask = "00.00.00"
        Me.mtbBootDate02.Name = "mtbBootDate02"
        Me.mtbBootDate02.Size = New System.Drawing.Size(51, 20)
        Me.mtbBootDate02.SkipLiterals = False
        Me.mtbBootDate02.TabIndex = 28
        Me.mtbBootDate02.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtbBootDate01
        '
        Me.mtbBootDate01.AsciiOnly = True
        Me.mtbBootDate01.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootDate01.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootDate01.ForeColor = System.Drawing.SystemColors.GrayText
        Me.mtbBootDate01.Location = New System.Drawing.Point(186, 238)
        Me.mtbBootDate01.Mask = "00.00.00"
        Me.mtbBootDate01.Name = "mtbBootDate01"
        Me.mtbBootDate01.Size = New System.Drawing.Size(51, 20)
        Me.mtbBootDate01.SkipLiterals = False
        Me.mtbBootDate01.TabIndex = 28
        Me.mtbBootDate01.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtbBootAppInfo
        '
        Me.mtbBootAppInfo.AsciiOnly = True
        Me.mtbBootAppInfo.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootAppInfo.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootAppInfo.Location = New System.Drawing.Point(279, 187)
        Me.mtbBootAppInfo.Name = "mtbBootAppInfo"
        Me.mtbBootAppInfo.Size = New System.Drawing.Size(68, 20)
        Me.mtbBootAppInfo.SkipLiterals = False
        Me.mtbBootAppInfo.TabIndex = 28
        Me.mtbBootAppInfo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MaskedTextBox_BootVer
        '
        Me.MaskedTextBox_BootVer.AsciiOnly = True
        Me.MaskedTextBox_BootVer.BackColor = System.Drawing.SystemColors.Control
        Me.MaskedTextBox_BootVer.Culture = New System.Globalization.CultureInfo("en-US")
        Me.MaskedTextBox_BootVer.Location = New System.Drawing.Point(186, 187)
        Me.MaskedTextBox_BootVer.Name = "MaskedTextBox_BootVer"
        Me.MaskedTextBox_BootVer.Size = New System.Drawing.Size(38, 20)
        Me.MaskedTextBox_BootVer.SkipLiterals = False
        Me.MaskedTextBox_BootVer.TabIndex = 28
        Me.MaskedTextBox_BootVer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtbBootMN
        '
        Me.mtbBootMN.AsciiOnly = True
        Me.mtbBootMN.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootMN.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootMN.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.mtbBootMN.ForeColor = System.Drawing.SystemColors.GrayText
        Me.mtbBootMN.Location = New System.Drawing.Point(186, 212)
        Me.mtbBootMN.Mask = "AAAA-AAAA-0000-0000"
        Me.mtbBootMN.Name = "mtbBootMN"
        Me.mtbBootMN.Size = New System.Drawing.Size(161, 22)
        Me.mtbBootMN.SkipLiterals = False
        Me.mtbBootMN.TabIndex = 28
        Me.mtbBootMN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtbBootRevHW
        '
        Me.mtbBootRevHW.AsciiOnly = True
        Me.mtbBootRevHW.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootRevHW.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootRevHW.Location = New System.Drawing.Point(324, 46)
        Me.mtbBootRevHW.Name = "mtbBootRevHW"
        Me.mtbBootRevHW.ReadOnly = True
        Me.mtbBootRevHW.Size = New System.Drawing.Size(23, 20)
        Me.mtbBootRevHW.SkipLiterals = False
        Me.mtbBootRevHW.TabIndex = 28
        Me.mtbBootRevHW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtbBootCode
        '
        Me.mtbBootCode.AsciiOnly = True
        Me.mtbBootCode.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootCode.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootCode.Location = New System.Drawing.Point(254, 46)
        Me.mtbBootCode.Name = "mtbBootCode"
        Me.mtbBootCode.ReadOnly = True
        Me.mtbBootCode.Size = New System.Drawing.Size(15, 20)
        Me.mtbBootCode.SkipLiterals = False
        Me.mtbBootCode.TabIndex = 28
        Me.mtbBootCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_BootDate2
        '
        Me.Label_BootDate2.AutoSize = True
        Me.Label_BootDate2.Location = New System.Drawing.Point(245, 241)
        Me.Label_BootDate2.Name = "Label_BootDate2"
        Me.Label_BootDate2.Size = New System.Drawing.Size(49, 13)
        Me.Label_BootDate2.TabIndex = 27
        Me.Label_BootDate2.Text = "Date #2:"
        '
        'Label_BootDate1
        '
        Me.Label_BootDate1.AutoSize = True
        Me.Label_BootDate1.Location = New System.Drawing.Point(134, 241)
        Me.Label_BootDate1.Name = "Label_BootDate1"
        Me.Label_BootDate1.Size = New System.Drawing.Size(49, 13)
        Me.Label_BootDate1.TabIndex = 27
        Me.Label_BootDate1.Text = "Date #1:"
        '
        'Label_BootAppInfo
        '
        Me.Label_BootAppInfo.AutoSize = True
        Me.Label_BootAppInfo.Location = New System.Drawing.Point(226, 190)
        Me.Label_BootAppInfo.Name = "Label_BootAppInfo"
        Me.Label_BootAppInfo.Size = New System.Drawing.Size(53, 13)
        Me.Label_BootAppInfo.TabIndex = 27
        Me.Label_BootAppInfo.Text = "App. ver.:"
        '
        'Label_BootVer
        '
        Me.Label_BootVer.AutoSize = True
        Me.Label_BootVer.Location = New System.Drawing.Point(134, 190)
        Me.Label_BootVer.Name = "Label_BootVer"
        Me.Label_BootVer.Size = New System.Drawing.Size(53, 13)
        Me.Label_BootVer.TabIndex = 27
        Me.Label_BootVer.Text = "Boot ver.:"
        '
        'mtbBootType
        '
        Me.mtbBootType.BackColor = System.Drawing.SystemColors.Control
        Me.mtbBootType.Culture = New System.Globalization.CultureInfo("en-US")
        Me.mtbBootType.Location = New System.Drawing.Point(198, 46)
        Me.mtbBootType.Name = "mtbBootType"
        Me.mtbBootType.ReadOnly = True
        Me.mtbBootType.Size = New System.Drawing.Size(15, 20)
        Me.mtbBootType.SkipLiterals = False
        Me.mtbBootType.TabIndex = 28
        '
        'Label_BootMN
        '
        Me.Label_BootMN.AutoSize = True
        Me.Label_BootMN.Location = New System.Drawing.Point(134, 215)
        Me.Label_BootMN.Name = "Label_BootMN"
        Me.Label_BootMN.Size = New System.Drawing.Size(32, 13)
        Me.Label_BootMN.TabIndex = 27
        Me.Label_BootMN.Text = "M/N:"
        '
        'Label_BootRev
        '
        Me.Label_BootRev.AutoSize = True
        Me.Label_BootRev.Location = New System.Drawing.Point(275, 49)
        Me.Label_BootRev.Name = "Label_BootRev"
        Me.Label_BootRev.Size = New System.Drawing.Size(51, 13)
        Me.Label_BootRev.TabIndex = 27
        Me.Label_BootRev.Text = "Revision:"
        '
        'Label_BootCode
        '
        Me.Label_BootCode.AutoSize = True
        Me.Label_BootCode.Location = New System.Drawing.Point(219, 49)
        Me.Label_BootCode.Name = "Label_BootCode"
        Me.Label_BootCode.Size = New System.Drawing.Size(35, 13)
        Me.Label_BootCode.TabIndex = 27
        Me.Label_BootCode.Text = "Code:"
        '
        'Label_BootType
        '
        Me.Label_BootType.AutoSize = True
        Me.Label_BootType.Location = New System.Drawing.Point(140, 49)
        Me.Label_BootType.Name = "Label_BootType"
        Me.Label_BootType.Size = New System.Drawing.Size(58, 13)
        Me.Label_BootType.TabIndex = 27
        Me.Label_BootType.Text = "PCB Type:"
        '
        'cbBootHW
        '
        Me.cbBootHW.FormattingEnabled = True
        Me.cbBootHW.Location = New System.Drawing.Point(137, 19)
        Me.cbBootHW.Name = "cbBootHW"
        Me.cbBootHW.Size = New System.Drawing.Size(210, 21)
        Me.cbBootHW.TabIndex = 25
        '
        'btnGoBootAPP
        '
        Me.btnGoBootAPP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGoBootAPP.Location = New System.Drawing.Point(14, 238)
        Me.btnGoBootAPP.Name = "btnGoBootAPP"
        Me.btnGoBootAPP.Size = New System.Drawing.Size(84, 22)
        Me.btnGoBootAPP.TabIndex = 24
        Me.btnGoBootAPP.Visible = False
        '
        'btnBootEvent
        '
        Me.btnBootEvent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBootEvent.Location = New System.Drawing.Point(14, 210)
        Me.btnBootEvent.Name = "btnBootEvent"
        Me.btnBootEvent.Size = New System.Drawing.Size(84, 22)
        Me.btnBootEvent.TabIndex = 23
        Me.btnBootEvent.Text = "INIT"
        '
        'CheckBox_MakeCRC
        '
        Me.CheckBox_MakeCRC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_MakeCRC.Location = New System.Drawing.Point(14, 167)
        Me.CheckBox_MakeCRC.Name = "CheckBox_MakeCRC"
        Me.CheckBox_MakeCRC.Size = New System.Drawing.Size(86, 14)
        Me.CheckBox_MakeCRC.TabIndex = 0
        Me.CheckBox_MakeCRC.Text = "Make CRC"
        '
        'chbKeepBoot
        '
        Me.chbKeepBoot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbKeepBoot.Location = New System.Drawing.Point(14, 187)
        Me.chbKeepBoot.Name = "chbKeepBoot"
        Me.chbKeepBoot.Size = New System.Drawing.Size(86, 14)
        Me.chbKeepBoot.TabIndex = 0
        Me.chbKeepBoot.Text = "Keep Boot"
        '
        'chbBootDeveloper
        '
        Me.chbBootDeveloper.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbBootDeveloper.Location = New System.Drawing.Point(14, 127)
        Me.chbBootDeveloper.Name = "chbBootDeveloper"
        Me.chbBootDeveloper.Size = New System.Drawing.Size(86, 14)
        Me.chbBootDeveloper.TabIndex = 0
        Me.chbBootDeveloper.Text = "Developer"
        '
        'TabPage_ISP
        '
        Me.TabPage_ISP.Controls.Add(Me.GroupBox_ISP)
        Me.TabPage_ISP.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.TabPage_ISP.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_ISP.Name = "TabPage_ISP"
        Me.TabPage_ISP.Size = New System.Drawing.Size(382, 274)
        Me.TabPage_ISP.TabIndex = 4
        Me.TabPage_ISP.Text = "ISP"
        Me.TabPage_ISP.UseVisualStyleBackColor = True
        '
        'GroupBox_ISP
        '
        Me.GroupBox_ISP.Controls.Add(Me.DataGrid_XAF)
        Me.GroupBox_ISP.Controls.Add(Me.ComboBox_NND)
        Me.GroupBox_ISP.Controls.Add(Me.ComboBox_CRIS)
        Me.GroupBox_ISP.Controls.Add(Me.Button_MCU_ERASE)
        Me.GroupBox_ISP.Controls.Add(Me.Button_MCU_INIT)
        Me.GroupBox_ISP.Controls.Add(Me.CheckBox_ISP_ON)
        Me.GroupBox_ISP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_ISP.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox_ISP.Name = "GroupBox_ISP"
        Me.GroupBox_ISP.Size = New System.Drawing.Size(368, 266)
        Me.GroupBox_ISP.TabIndex = 2
        Me.GroupBox_ISP.TabStop = False
        Me.GroupBox_ISP.Text = "Init MCU"
        '
        'DataGrid_XAF
        '
        Me.DataGrid_XAF.CaptionText = "XAF"
        Me.DataGrid_XAF.DataMember = ""
        Me.DataGrid_XAF.HeaderForeColor = System.Drawing.SystemColors.WindowText
        Me.DataGrid_XAF.Location = New System.Drawing.Point(186, 18)
        Me.DataGrid_XAF.Name = "DataGrid_XAF"
        Me.DataGrid_XAF.PreferredColumnWidth = 45
        Me.DataGrid_XAF.Size = New System.Drawing.Size(178, 246)
        Me.DataGrid_XAF.TabIndex = 39
        '
        'ComboBox_NND
        '
        Me.ComboBox_NND.Location = New System.Drawing.Point(14, 46)
        Me.ComboBox_NND.Name = "ComboBox_NND"
        Me.ComboBox_NND.Size = New System.Drawing.Size(42, 21)
        Me.ComboBox_NND.TabIndex = 38
        '
        'ComboBox_CRIS
        '
        Me.ComboBox_CRIS.Location = New System.Drawing.Point(14, 19)
        Me.ComboBox_CRIS.Name = "ComboBox_CRIS"
        Me.ComboBox_CRIS.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox_CRIS.TabIndex = 25
        '
        'Button_MCU_ERASE
        '
        Me.Button_MCU_ERASE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_MCU_ERASE.Location = New System.Drawing.Point(14, 238)
        Me.Button_MCU_ERASE.Name = "Button_MCU_ERASE"
        Me.Button_MCU_ERASE.Size = New System.Drawing.Size(84, 22)
        Me.Button_MCU_ERASE.TabIndex = 24
        Me.Button_MCU_ERASE.Text = "ERASE"
        '
        'Button_MCU_INIT
        '
        Me.Button_MCU_INIT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_MCU_INIT.Location = New System.Drawing.Point(14, 210)
        Me.Button_MCU_INIT.Name = "Button_MCU_INIT"
        Me.Button_MCU_INIT.Size = New System.Drawing.Size(84, 22)
        Me.Button_MCU_INIT.TabIndex = 23
        Me.Button_MCU_INIT.Text = "INIT"
        '
        'CheckBox_ISP_ON
        '
        Me.CheckBox_ISP_ON.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox_ISP_ON.Location = New System.Drawing.Point(14, 180)
        Me.CheckBox_ISP_ON.Name = "CheckBox_ISP_ON"
        Me.CheckBox_ISP_ON.Size = New System.Drawing.Size(48, 14)
        Me.CheckBox_ISP_ON.TabIndex = 0
        Me.CheckBox_ISP_ON.Text = "ISP"
        '
        'TabPage_OBJ
        '
        Me.TabPage_OBJ.Controls.Add(Me.GroupBox_OBJ_Init)
        Me.TabPage_OBJ.Controls.Add(Me.TextBox_OBJ_Discription)
        Me.TabPage_OBJ.Controls.Add(Me.TextBox_OBJ_Mark)
        Me.TabPage_OBJ.Controls.Add(Me.Button_OBJ_Discription)
        Me.TabPage_OBJ.Controls.Add(Me.Button_OBJ_Mark)
        Me.TabPage_OBJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TabPage_OBJ.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_OBJ.Name = "TabPage_OBJ"
        Me.TabPage_OBJ.Size = New System.Drawing.Size(382, 274)
        Me.TabPage_OBJ.TabIndex = 3
        Me.TabPage_OBJ.Text = "OBJ"
        Me.TabPage_OBJ.UseVisualStyleBackColor = True
        '
        'GroupBox_OBJ_Init
        '
        Me.GroupBox_OBJ_Init.Controls.Add(Me.Button_OBJ_Name)
        Me.GroupBox_OBJ_Init.Controls.Add(Me.Button_OBJ_PathFile)
        Me.GroupBox_OBJ_Init.Controls.Add(Me.Button_OBJ_Save)
        Me.GroupBox_OBJ_Init.Controls.Add(Me.Button_OBJ_Load)
        Me.GroupBox_OBJ_Init.Controls.Add(Me.TextBox_ALL_OBJ)
        Me.GroupBox_OBJ_Init.Controls.Add(Me.Label_ALL_OBJ)
        Me.GroupBox_OBJ_Init.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_OBJ_Init.Location = New System.Drawing.Point(104, 128)
        Me.GroupBox_OBJ_Init.Name = "GroupBox_OBJ_Init"
        Me.GroupBox_OBJ_Init.Size = New System.Drawing.Size(120, 62)
        Me.GroupBox_OBJ_Init.TabIndex = 32
        Me.GroupBox_OBJ_Init.TabStop = False
        Me.GroupBox_OBJ_Init.Text = "Init NND OBJ's"
        '
        'Button_OBJ_Name
        '
        Me.Button_OBJ_Name.Enabled = False
        Me.Button_OBJ_Name.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_Name.Location = New System.Drawing.Point(76, 16)
        Me.Button_OBJ_Name.Name = "Button_OBJ_Name"
        Me.Button_OBJ_Name.Size = New System.Drawing.Size(40, 20)
        Me.Button_OBJ_Name.TabIndex = 34
        Me.Button_OBJ_Name.Text = "Name"
        '
        'Button_OBJ_PathFile
        '
        Me.Button_OBJ_PathFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_PathFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_PathFile.Location = New System.Drawing.Point(76, 38)
        Me.Button_OBJ_PathFile.Name = "Button_OBJ_PathFile"
        Me.Button_OBJ_PathFile.Size = New System.Drawing.Size(40, 20)
        Me.Button_OBJ_PathFile.TabIndex = 28
        Me.Button_OBJ_PathFile.Text = "Path..."
        '
        'Button_OBJ_Save
        '
        Me.Button_OBJ_Save.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_Save.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_Save.Location = New System.Drawing.Point(6, 38)
        Me.Button_OBJ_Save.Name = "Button_OBJ_Save"
        Me.Button_OBJ_Save.Size = New System.Drawing.Size(34, 20)
        Me.Button_OBJ_Save.TabIndex = 28
        Me.Button_OBJ_Save.Text = "Save"
        '
        'Button_OBJ_Load
        '
        Me.Button_OBJ_Load.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_Load.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_Load.Location = New System.Drawing.Point(42, 38)
        Me.Button_OBJ_Load.Name = "Button_OBJ_Load"
        Me.Button_OBJ_Load.Size = New System.Drawing.Size(32, 20)
        Me.Button_OBJ_Load.TabIndex = 28
        Me.Button_OBJ_Load.Text = "Load"
        '
        'TextBox_ALL_OBJ
        '
        Me.TextBox_ALL_OBJ.Location = New System.Drawing.Point(38, 16)
        Me.TextBox_ALL_OBJ.Name = "TextBox_ALL_OBJ"
        Me.TextBox_ALL_OBJ.Size = New System.Drawing.Size(20, 20)
        Me.TextBox_ALL_OBJ.TabIndex = 1
        Me.TextBox_ALL_OBJ.Text = "80"
        '
        'Label_ALL_OBJ
        '
        Me.Label_ALL_OBJ.Location = New System.Drawing.Point(6, 19)
        Me.Label_ALL_OBJ.Name = "Label_ALL_OBJ"
        Me.Label_ALL_OBJ.Size = New System.Drawing.Size(36, 16)
        Me.Label_ALL_OBJ.TabIndex = 33
        Me.Label_ALL_OBJ.Text = "All: 0x"
        '
        'TextBox_OBJ_Discription
        '
        Me.TextBox_OBJ_Discription.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_OBJ_Discription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_OBJ_Discription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TextBox_OBJ_Discription.Location = New System.Drawing.Point(132, 250)
        Me.TextBox_OBJ_Discription.Name = "TextBox_OBJ_Discription"
        Me.TextBox_OBJ_Discription.ReadOnly = True
        Me.TextBox_OBJ_Discription.Size = New System.Drawing.Size(236, 13)
        Me.TextBox_OBJ_Discription.TabIndex = 31
        Me.TextBox_OBJ_Discription.Visible = False
        '
        'TextBox_OBJ_Mark
        '
        Me.TextBox_OBJ_Mark.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_OBJ_Mark.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_OBJ_Mark.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TextBox_OBJ_Mark.Location = New System.Drawing.Point(28, 250)
        Me.TextBox_OBJ_Mark.Name = "TextBox_OBJ_Mark"
        Me.TextBox_OBJ_Mark.ReadOnly = True
        Me.TextBox_OBJ_Mark.Size = New System.Drawing.Size(78, 13)
        Me.TextBox_OBJ_Mark.TabIndex = 29
        Me.TextBox_OBJ_Mark.Visible = False
        '
        'Button_OBJ_Discription
        '
        Me.Button_OBJ_Discription.Enabled = False
        Me.Button_OBJ_Discription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_Discription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_Discription.Location = New System.Drawing.Point(108, 246)
        Me.Button_OBJ_Discription.Name = "Button_OBJ_Discription"
        Me.Button_OBJ_Discription.Size = New System.Drawing.Size(22, 20)
        Me.Button_OBJ_Discription.TabIndex = 30
        Me.Button_OBJ_Discription.Text = "..."
        Me.Button_OBJ_Discription.Visible = False
        '
        'Button_OBJ_Mark
        '
        Me.Button_OBJ_Mark.Enabled = False
        Me.Button_OBJ_Mark.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_OBJ_Mark.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Button_OBJ_Mark.Location = New System.Drawing.Point(4, 246)
        Me.Button_OBJ_Mark.Name = "Button_OBJ_Mark"
        Me.Button_OBJ_Mark.Size = New System.Drawing.Size(22, 20)
        Me.Button_OBJ_Mark.TabIndex = 28
        Me.Button_OBJ_Mark.Text = "..."
        Me.Button_OBJ_Mark.Visible = False
        '
        'TabPage_Common
        '
        Me.TabPage_Common.BackColor = System.Drawing.Color.Transparent
        Me.TabPage_Common.Controls.Add(Me.GroupBox_NND)
        Me.TabPage_Common.Controls.Add(Me.GroupBox_MCU)
        Me.TabPage_Common.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Common.Name = "TabPage_Common"
        Me.TabPage_Common.Size = New System.Drawing.Size(382, 274)
        Me.TabPage_Common.TabIndex = 0
        Me.TabPage_Common.Text = "Common"
        Me.TabPage_Common.UseVisualStyleBackColor = True
        '
        'GroupBox_NND
        '
        Me.GroupBox_NND.Controls.Add(Me.TextBox_NND_FLASHUtil)
        Me.GroupBox_NND.Controls.Add(Me.Button_FLASHUtil)
        Me.GroupBox_NND.Controls.Add(Me.Label16)
        Me.GroupBox_NND.Controls.Add(Me.Button_PathHASH)
        Me.GroupBox_NND.Controls.Add(Me.Label_NND_PathHASH)
        Me.GroupBox_NND.Controls.Add(Me.Label14)
        Me.GroupBox_NND.Controls.Add(Me.TextBox_NND_Discription)
        Me.GroupBox_NND.Controls.Add(Me.TextBox_NND_Mark)
        Me.GroupBox_NND.Controls.Add(Me.Button_NND_Discription)
        Me.GroupBox_NND.Controls.Add(Me.Button_NND_Mark)
        Me.GroupBox_NND.Controls.Add(Me.Button_PathAPP)
        Me.GroupBox_NND.Controls.Add(Me.Button_PathBOOT)
        Me.GroupBox_NND.Controls.Add(Me.Label13)
        Me.GroupBox_NND.Controls.Add(Me.Label12)
        Me.GroupBox_NND.Controls.Add(Me.Label_NND_PathAPP)
        Me.GroupBox_NND.Controls.Add(Me.Label_NND_PathBOOT)
        Me.GroupBox_NND.Controls.Add(Me.Label10)
        Me.GroupBox_NND.Controls.Add(Me.Label9)
        Me.GroupBox_NND.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_NND.Location = New System.Drawing.Point(4, 138)
        Me.GroupBox_NND.Name = "GroupBox_NND"
        Me.GroupBox_NND.Size = New System.Drawing.Size(374, 138)
        Me.GroupBox_NND.TabIndex = 1
        Me.GroupBox_NND.TabStop = False
        Me.GroupBox_NND.Text = "NND"
        '
        'TextBox_NND_FLASHUtil
        '
        Me.TextBox_NND_FLASHUtil.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_NND_FLASHUtil.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_NND_FLASHUtil.Location = New System.Drawing.Point(102, 111)
        Me.TextBox_NND_FLASHUtil.Name = "TextBox_NND_FLASHUtil"
        Me.TextBox_NND_FLASHUtil.Size = New System.Drawing.Size(254, 13)
        Me.TextBox_NND_FLASHUtil.TabIndex = 35
        Me.TextBox_NND_FLASHUtil.Text = "-"
        '
        'Button_FLASHUtil
        '
        Me.Button_FLASHUtil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_FLASHUtil.Location = New System.Drawing.Point(76, 107)
        Me.Button_FLASHUtil.Name = "Button_FLASHUtil"
        Me.Button_FLASHUtil.Size = New System.Drawing.Size(22, 20)
        Me.Button_FLASHUtil.TabIndex = 33
        Me.Button_FLASHUtil.Text = "..."
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(6, 111)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 14)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "Flash Utility:"
        '
        'Button_PathHASH
        '
        Me.Button_PathHASH.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PathHASH.Location = New System.Drawing.Point(76, 88)
        Me.Button_PathHASH.Name = "Button_PathHASH"
        Me.Button_PathHASH.Size = New System.Drawing.Size(22, 20)
        Me.Button_PathHASH.TabIndex = 30
        Me.Button_PathHASH.Text = "..."
        '
        'Label_NND_PathHASH
        '
        Me.Label_NND_PathHASH.Location = New System.Drawing.Point(99, 92)
        Me.Label_NND_PathHASH.Name = "Label_NND_PathHASH"
        Me.Label_NND_PathHASH.Size = New System.Drawing.Size(257, 14)
        Me.Label_NND_PathHASH.TabIndex = 31
        Me.Label_NND_PathHASH.Text = "-"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(6, 92)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 14)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "Path DATA:"
        '
        'TextBox_NND_Discription
        '
        Me.TextBox_NND_Discription.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_NND_Discription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_NND_Discription.Location = New System.Drawing.Point(102, 35)
        Me.TextBox_NND_Discription.Name = "TextBox_NND_Discription"
        Me.TextBox_NND_Discription.ReadOnly = True
        Me.TextBox_NND_Discription.Size = New System.Drawing.Size(254, 13)
        Me.TextBox_NND_Discription.TabIndex = 28
        Me.TextBox_NND_Discription.Text = "-"
        '
        'TextBox_NND_Mark
        '
        Me.TextBox_NND_Mark.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_NND_Mark.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_NND_Mark.Location = New System.Drawing.Point(102, 16)
        Me.TextBox_NND_Mark.Name = "TextBox_NND_Mark"
        Me.TextBox_NND_Mark.ReadOnly = True
        Me.TextBox_NND_Mark.Size = New System.Drawing.Size(112, 13)
        Me.TextBox_NND_Mark.TabIndex = 27
        Me.TextBox_NND_Mark.Text = "-"
        '
        'Button_NND_Discription
        '
        Me.Button_NND_Discription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_NND_Discription.Location = New System.Drawing.Point(76, 31)
        Me.Button_NND_Discription.Name = "Button_NND_Discription"
        Me.Button_NND_Discription.Size = New System.Drawing.Size(22, 20)
        Me.Button_NND_Discription.TabIndex = 24
        Me.Button_NND_Discription.Text = "..."
        '
        'Button_NND_Mark
        '
        Me.Button_NND_Mark.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_NND_Mark.Location = New System.Drawing.Point(76, 12)
        Me.Button_NND_Mark.Name = "Button_NND_Mark"
        Me.Button_NND_Mark.Size = New System.Drawing.Size(22, 20)
        Me.Button_NND_Mark.TabIndex = 23
        Me.Button_NND_Mark.Text = "..."
        '
        'Button_PathAPP
        '
        Me.Button_PathAPP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PathAPP.Location = New System.Drawing.Point(76, 69)
        Me.Button_PathAPP.Name = "Button_PathAPP"
        Me.Button_PathAPP.Size = New System.Drawing.Size(22, 20)
        Me.Button_PathAPP.TabIndex = 19
        Me.Button_PathAPP.Text = "..."
        '
        'Button_PathBOOT
        '
        Me.Button_PathBOOT.Enabled = False
        Me.Button_PathBOOT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_PathBOOT.Location = New System.Drawing.Point(76, 50)
        Me.Button_PathBOOT.Name = "Button_PathBOOT"
        Me.Button_PathBOOT.Size = New System.Drawing.Size(22, 20)
        Me.Button_PathBOOT.TabIndex = 18
        Me.Button_PathBOOT.Text = "..."
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 35)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 14)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Discription:"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(6, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 14)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Name:"
        '
        'Label_NND_PathAPP
        '
        Me.Label_NND_PathAPP.Location = New System.Drawing.Point(99, 73)
        Me.Label_NND_PathAPP.Name = "Label_NND_PathAPP"
        Me.Label_NND_PathAPP.Size = New System.Drawing.Size(257, 14)
        Me.Label_NND_PathAPP.TabIndex = 20
        Me.Label_NND_PathAPP.Text = "-"
        '
        'Label_NND_PathBOOT
        '
        Me.Label_NND_PathBOOT.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.Label_NND_PathBOOT.Location = New System.Drawing.Point(99, 54)
        Me.Label_NND_PathBOOT.Name = "Label_NND_PathBOOT"
        Me.Label_NND_PathBOOT.Size = New System.Drawing.Size(257, 14)
        Me.Label_NND_PathBOOT.TabIndex = 17
        Me.Label_NND_PathBOOT.Text = "-"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 14)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Path APP:"
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.Label9.Location = New System.Drawing.Point(6, 54)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 14)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Path BOOT:"
        '
        'GroupBox_MCU
        '
        Me.GroupBox_MCU.Controls.Add(Me.Text_NND_Serial)
        Me.GroupBox_MCU.Controls.Add(Me.ComboBox_SelectMSU)
        Me.GroupBox_MCU.Controls.Add(Me.Button_ChangeMCU)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_SizeSmartBoot)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_SizeDATA)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_OffsetDATA)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_AdrSmartBoot)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_SizeAPP)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_AdrStartAPP)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_Name)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_Famaly)
        Me.GroupBox_MCU.Controls.Add(Me.Button_ChangePROG)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_Remap)
        Me.GroupBox_MCU.Controls.Add(Me.Label17)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_IAP)
        Me.GroupBox_MCU.Controls.Add(Me.Label_MCU_ISP)
        Me.GroupBox_MCU.Controls.Add(Me.Label11)
        Me.GroupBox_MCU.Controls.Add(Me.Label6)
        Me.GroupBox_MCU.Controls.Add(Me.Label5)
        Me.GroupBox_MCU.Controls.Add(Me.Label8)
        Me.GroupBox_MCU.Controls.Add(Me.Label7)
        Me.GroupBox_MCU.Controls.Add(Me.Label4)
        Me.GroupBox_MCU.Controls.Add(Me.Label3)
        Me.GroupBox_MCU.Controls.Add(Me.Label2)
        Me.GroupBox_MCU.Controls.Add(Me.Label1)
        Me.GroupBox_MCU.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_MCU.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox_MCU.Name = "GroupBox_MCU"
        Me.GroupBox_MCU.Size = New System.Drawing.Size(372, 134)
        Me.GroupBox_MCU.TabIndex = 0
        Me.GroupBox_MCU.TabStop = False
        Me.GroupBox_MCU.Text = "MCU"
        '
        'Text_NND_Serial
        '
        Me.Text_NND_Serial.BackColor = System.Drawing.SystemColors.Control
        Me.Text_NND_Serial.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text_NND_Serial.Location = New System.Drawing.Point(238, 99)
        Me.Text_NND_Serial.Name = "Text_NND_Serial"
        Me.Text_NND_Serial.ReadOnly = True
        Me.Text_NND_Serial.Size = New System.Drawing.Size(90, 13)
        Me.Text_NND_Serial.TabIndex = 28
        Me.Text_NND_Serial.Text = "-"
        '
        'ComboBox_SelectMSU
        '
        Me.ComboBox_SelectMSU.Location = New System.Drawing.Point(9, 14)
        Me.ComboBox_SelectMSU.Name = "ComboBox_SelectMSU"
        Me.ComboBox_SelectMSU.Size = New System.Drawing.Size(131, 21)
        Me.ComboBox_SelectMSU.TabIndex = 16
        Me.ComboBox_SelectMSU.Text = "Select MCU"
        '
        'Button_ChangeMCU
        '
        Me.Button_ChangeMCU.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_ChangeMCU.Location = New System.Drawing.Point(146, 13)
        Me.Button_ChangeMCU.Name = "Button_ChangeMCU"
        Me.Button_ChangeMCU.Size = New System.Drawing.Size(22, 20)
        Me.Button_ChangeMCU.TabIndex = 15
        Me.Button_ChangeMCU.Text = "..."
        '
        'Label_MCU_SizeSmartBoot
        '
        Me.Label_MCU_SizeSmartBoot.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_SizeSmartBoot.Location = New System.Drawing.Point(75, 50)
        Me.Label_MCU_SizeSmartBoot.Name = "Label_MCU_SizeSmartBoot"
        Me.Label_MCU_SizeSmartBoot.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_SizeSmartBoot.TabIndex = 5
        Me.Label_MCU_SizeSmartBoot.Text = "-"
        Me.Label_MCU_SizeSmartBoot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_SizeDATA
        '
        Me.Label_MCU_SizeDATA.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_SizeDATA.Location = New System.Drawing.Point(75, 110)
        Me.Label_MCU_SizeDATA.Name = "Label_MCU_SizeDATA"
        Me.Label_MCU_SizeDATA.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_SizeDATA.TabIndex = 4
        Me.Label_MCU_SizeDATA.Text = "-"
        Me.Label_MCU_SizeDATA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_OffsetDATA
        '
        Me.Label_MCU_OffsetDATA.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_OffsetDATA.Location = New System.Drawing.Point(75, 95)
        Me.Label_MCU_OffsetDATA.Name = "Label_MCU_OffsetDATA"
        Me.Label_MCU_OffsetDATA.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_OffsetDATA.TabIndex = 4
        Me.Label_MCU_OffsetDATA.Text = "-"
        Me.Label_MCU_OffsetDATA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_AdrSmartBoot
        '
        Me.Label_MCU_AdrSmartBoot.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_AdrSmartBoot.Location = New System.Drawing.Point(75, 35)
        Me.Label_MCU_AdrSmartBoot.Name = "Label_MCU_AdrSmartBoot"
        Me.Label_MCU_AdrSmartBoot.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_AdrSmartBoot.TabIndex = 4
        Me.Label_MCU_AdrSmartBoot.Text = "-"
        Me.Label_MCU_AdrSmartBoot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_SizeAPP
        '
        Me.Label_MCU_SizeAPP.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_SizeAPP.Location = New System.Drawing.Point(75, 80)
        Me.Label_MCU_SizeAPP.Name = "Label_MCU_SizeAPP"
        Me.Label_MCU_SizeAPP.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_SizeAPP.TabIndex = 3
        Me.Label_MCU_SizeAPP.Text = "-"
        Me.Label_MCU_SizeAPP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_AdrStartAPP
        '
        Me.Label_MCU_AdrStartAPP.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_AdrStartAPP.Location = New System.Drawing.Point(75, 65)
        Me.Label_MCU_AdrStartAPP.Name = "Label_MCU_AdrStartAPP"
        Me.Label_MCU_AdrStartAPP.Size = New System.Drawing.Size(86, 16)
        Me.Label_MCU_AdrStartAPP.TabIndex = 2
        Me.Label_MCU_AdrStartAPP.Text = "-"
        Me.Label_MCU_AdrStartAPP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_MCU_Name
        '
        Me.Label_MCU_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_MCU_Name.Location = New System.Drawing.Point(6, 16)
        Me.Label_MCU_Name.Name = "Label_MCU_Name"
        Me.Label_MCU_Name.Size = New System.Drawing.Size(134, 16)
        Me.Label_MCU_Name.TabIndex = 1
        Me.Label_MCU_Name.Text = "-"
        '
        'Label_MCU_Famaly
        '
        Me.Label_MCU_Famaly.Location = New System.Drawing.Point(200, 16)
        Me.Label_MCU_Famaly.Name = "Label_MCU_Famaly"
        Me.Label_MCU_Famaly.Size = New System.Drawing.Size(TIME_OBJ_ANSWER, 16)
        Me.Label_MCU_Famaly.TabIndex = 0
        Me.Label_MCU_Famaly.Text = "-"
        '
        'Button_ChangePROG
        '
        Me.Button_ChangePROG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_ChangePROG.Location = New System.Drawing.Point(172, 13)
        Me.Button_ChangePROG.Name = "Button_ChangePROG"
        Me.Button_ChangePROG.Size = New System.Drawing.Size(22, 20)
        Me.Button_ChangePROG.TabIndex = 17
        Me.Button_ChangePROG.Text = "<>"
        Me.Button_ChangePROG.Visible = False
        '
        'Label_MCU_Remap
        '
        Me.Label_MCU_Remap.Location = New System.Drawing.Point(241, 51)
        Me.Label_MCU_Remap.Name = "Label_MCU_Remap"
        Me.Label_MCU_Remap.Size = New System.Drawing.Size(32, 16)
        Me.Label_MCU_Remap.TabIndex = 21
        Me.Label_MCU_Remap.Text = "-"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(200, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 16)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Remap: "
        '
        'Label_MCU_IAP
        '
        Me.Label_MCU_IAP.Location = New System.Drawing.Point(241, 83)
        Me.Label_MCU_IAP.Name = "Label_MCU_IAP"
        Me.Label_MCU_IAP.Size = New System.Drawing.Size(32, 16)
        Me.Label_MCU_IAP.TabIndex = 12
        Me.Label_MCU_IAP.Text = "-"
        '
        'Label_MCU_ISP
        '
        Me.Label_MCU_ISP.Location = New System.Drawing.Point(241, 67)
        Me.Label_MCU_ISP.Name = "Label_MCU_ISP"
        Me.Label_MCU_ISP.Size = New System.Drawing.Size(32, 16)
        Me.Label_MCU_ISP.TabIndex = 11
        Me.Label_MCU_ISP.Text = "-"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(200, 99)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 16)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "S/N: "
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(200, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "ISP: "
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(200, 83)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Boot: "
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 110)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(76, 16)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "DATA size: "
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 95)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "DATA offset: "
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "BOOT size: "
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "BOOT offset: "
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "APP   size: "
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "APP   offset: "
        '
        'TabControl_NND
        '
        Me.TabControl_NND.Controls.Add(Me.TabPage_Common)
        Me.TabControl_NND.Controls.Add(Me.TabPage_BOOT)
        Me.TabControl_NND.Controls.Add(Me.TabPage_OBJ)
        Me.TabControl_NND.Controls.Add(Me.TabPage_ISP)
        Me.TabControl_NND.Controls.Add(Me.TabPage_Devices)
        Me.TabControl_NND.Controls.Add(Me.TabPageQRScan)
        Me.TabControl_NND.Location = New System.Drawing.Point(4, 6)
        Me.TabControl_NND.Name = "TabControl_NND"
        Me.TabControl_NND.SelectedIndex = 0
        Me.TabControl_NND.Size = New System.Drawing.Size(390, 300)
        Me.TabControl_NND.TabIndex = 0
        '
        'TabPageQRScan
        '
        Me.TabPageQRScan.Controls.Add(Me.Button_Default)
        Me.TabPageQRScan.Controls.Add(Me.Label_Status)
        Me.TabPageQRScan.Controls.Add(Me.RichTextBox1)
        Me.TabPageQRScan.Controls.Add(Me.TextBox_Port)
        Me.TabPageQRScan.Controls.Add(Me.TextBox_IP)
        Me.TabPageQRScan.Controls.Add(Me.btnListen)
        Me.TabPageQRScan.Controls.Add(Me.ComboBox_SelectDevice)
        Me.TabPageQRScan.Location = New System.Drawing.Point(4, 22)
        Me.TabPageQRScan.Name = "TabPageQRScan"
        Me.TabPageQRScan.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageQRScan.Size = New System.Drawing.Size(382, 274)
        Me.TabPageQRScan.TabIndex = 6
        Me.TabPageQRScan.Text = "QR Scan"
        Me.TabPageQRScan.UseVisualStyleBackColor = True
        '
        'Button_Default
        '
        Me.Button_Default.Location = New System.Drawing.Point(10, 41)
        Me.Button_Default.Name = "Button_Default"
        Me.Button_Default.Size = New System.Drawing.Size(51, 23)
        Me.Button_Default.TabIndex = 6
        Me.Button_Default.Text = "Default"
        Me.Button_Default.UseVisualStyleBackColor = True
        Me.Button_Default.Visible = False
        '
        'Label_Status
        '
        Me.Label_Status.AutoSize = True
        Me.Label_Status.Location = New System.Drawing.Point(7, 260)
        Me.Label_Status.Name = "Label_Status"
        Me.Label_Status.Size = New System.Drawing.Size(37, 13)
        Me.Label_Status.TabIndex = 5
        Me.Label_Status.Text = "Status"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 97)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(369, 159)
        Me.RichTextBox1.TabIndex = 4
        Me.RichTextBox1.Text = ""
        '
        'TextBox_Port
        '
        Me.TextBox_Port.Location = New System.Drawing.Point(256, 15)
        Me.TextBox_Port.Name = "TextBox_Port"
        Me.TextBox_Port.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Port.TabIndex = 3
        Me.TextBox_Port.Text = "8190"
        '
        'TextBox_IP
        '
        Me.TextBox_IP.Location = New System.Drawing.Point(3, 15)
        Me.TextBox_IP.Name = "TextBox_IP"
        Me.TextBox_IP.Size = New System.Drawing.Size(244, 20)
        Me.TextBox_IP.TabIndex = 2
        Me.TextBox_IP.Text = "Any"
        '
        'btnListen
        '
        Me.btnListen.Location = New System.Drawing.Point(149, 41)
        Me.btnListen.Name = "btnListen"
        Me.btnListen.Size = New System.Drawing.Size(75, 23)
        Me.btnListen.TabIndex = 1
        Me.btnListen.Text = "Start"
        Me.btnListen.UseVisualStyleBackColor = True
        '
        'ComboBox_SelectDevice
        '
        Me.ComboBox_SelectDevice.FormattingEnabled = True
        Me.ComboBox_SelectDevice.Location = New System.Drawing.Point(6, 70)
        Me.ComboBox_SelectDevice.Name = "ComboBox_SelectDevice"
        Me.ComboBox_SelectDevice.Size = New System.Drawing.Size(364, 21)
        Me.ComboBox_SelectDevice.TabIndex = 0
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiMemu})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.Size = New System.Drawing.Size(113, 26)
        '
        'tsmiMemu
        '
        Me.tsmiMemu.Name = "tsmiMemu"
        Me.tsmiMemu.Size = New System.Drawing.Size(112, 22)
        Me.tsmiMemu.Text = "Update"
        '
        'BW_UDPListner
        '
        Me.BW_UDPListner.WorkerReportsProgress = True
        Me.BW_UDPListner.WorkerSupportsCancellation = True
        '
        'TimerRegistration
        '
        Me.TimerRegistration.Interval = 200
        '
        'frmNND
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 341)
        Me.Controls.Add(Me.ChB_AutoClose)
        Me.Controls.Add(Me.ChB_Transparent)
        Me.Controls.Add(Me.ChB_OnTop)
        Me.Controls.Add(Me.StatusStrip_NND)
        Me.Controls.Add(Me.TabControl_NND)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNND"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmNND"
        Me.TabPage_Devices.ResumeLayout(False)
        Me.GroupBox_Devices.ResumeLayout(False)
        Me.TabPage_BOOT.ResumeLayout(False)
        Me.GroupBox_Boot.ResumeLayout(False)
        Me.GroupBox_Boot.PerformLayout()
        Me.TabPage_ISP.ResumeLayout(False)
        Me.GroupBox_ISP.ResumeLayout(False)
        CType(Me.DataGrid_XAF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_OBJ.ResumeLayout(False)
        Me.TabPage_OBJ.PerformLayout()
        Me.GroupBox_OBJ_Init.ResumeLayout(False)
        Me.GroupBox_OBJ_Init.PerformLayout()
        Me.TabPage_Common.ResumeLayout(False)
        Me.GroupBox_NND.ResumeLayout(False)
        Me.GroupBox_NND.PerformLayout()
        Me.GroupBox_MCU.ResumeLayout(False)
        Me.GroupBox_MCU.PerformLayout()
        Me.TabControl_NND.ResumeLayout(False)
        Me.TabPageQRScan.ResumeLayout(False)
        Me.TabPageQRScan.PerformLayout()
        Me.cmsMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
