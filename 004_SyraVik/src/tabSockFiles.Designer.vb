<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tabSockFiles
    Inherits System.Windows.Forms.TabPage

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    'TabPage overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cbFiles = New System.Windows.Forms.ComboBox()
        Me.gbFiles = New System.Windows.Forms.GroupBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lvFiles = New System.Windows.Forms.ListView()
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.btnConnect = New System.Windows.Forms.CheckBox()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.chbCAN = New System.Windows.Forms.CheckBox()
        Me.tbCAN = New System.Windows.Forms.TextBox()
        Me.dgvConn = New System.Windows.Forms.DataGridView()
        Me.ColumnConn_En = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnConn_Protocol = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColumnConn_IP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnConn_Port = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnConn_MIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnConn_MAX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvGSM = New System.Windows.Forms.DataGridView()
        Me.ColumnGSM_En = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnGSM_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnGSM_Phone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvLAN = New System.Windows.Forms.DataGridView()
        Me.ColumnLAN_Val = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLAN_IP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctsMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.p = New System.Windows.Forms.Panel()
        Me.tbGPS = New System.Windows.Forms.TextBox()
        Me.lvNNDs = New System.Windows.Forms.ListView()
        Me.chNNDs = New System.Windows.Forms.ColumnHeader()
        Me.chName = New System.Windows.Forms.ColumnHeader()
        Me.chVerApp = New System.Windows.Forms.ColumnHeader()
        Me.chVerBoot = New System.Windows.Forms.ColumnHeader()
        Me.chPCB = New System.Windows.Forms.ColumnHeader()
        Me.chMCU = New System.Windows.Forms.ColumnHeader()
        Me.chSerial = New System.Windows.Forms.ColumnHeader()
        CType(Me.dgvConn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvGSM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLAN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbFiles
        '
        Me.cbFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cbFiles.FormattingEnabled = True
        Me.cbFiles.Location = New System.Drawing.Point(0, 0)
        Me.cbFiles.Name = "cbFiles"
        Me.cbFiles.Size = New System.Drawing.Size(121, 21)
        Me.cbFiles.TabIndex = 0
        '
        'gbFiles
        '
        Me.gbFiles.Location = New System.Drawing.Point(0, 0)
        Me.gbFiles.Name = "gbFiles"
        Me.gbFiles.Size = New System.Drawing.Size(200, 100)
        Me.gbFiles.TabIndex = 0
        Me.gbFiles.TabStop = False
        Me.gbFiles.Text = "..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lvFiles
        '
        Me.lvFiles.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader14})
        Me.lvFiles.Enabled = False
        Me.lvFiles.FullRowSelect = True
        Me.lvFiles.GridLines = True
        Me.lvFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFiles.HoverSelection = True
        Me.lvFiles.Location = New System.Drawing.Point(0, 0)
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.ShowGroups = False
        Me.lvFiles.ShowItemToolTips = True
        Me.lvFiles.Size = New System.Drawing.Size(121, 97)
        Me.lvFiles.TabIndex = 0
        Me.lvFiles.UseCompatibleStateImageBehavior = False
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = ""
        Me.ColumnHeader10.Width = 0
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "File"
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Kb"
        Me.ColumnHeader14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbName
        '
        Me.tbName.Font = New System.Drawing.Font("Nina", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbName.Location = New System.Drawing.Point(0, 0)
        Me.tbName.MaxLength = 15
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(100, 21)
        Me.tbName.TabIndex = 0
        '
        'btnConnect
        '
        Me.btnConnect.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnConnect.Font = New System.Drawing.Font("Nina", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnConnect.Location = New System.Drawing.Point(87, 2)
        Me.btnConnect.Margin = New System.Windows.Forms.Padding(0)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(14, 14)
        Me.btnConnect.TabIndex = 31
        Me.btnConnect.Text = "x"
        Me.btnConnect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'chbCAN
        '
        Me.chbCAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCAN.Font = New System.Drawing.Font("Nina", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.chbCAN.Location = New System.Drawing.Point(0, 0)
        Me.chbCAN.Name = "chbCAN"
        Me.chbCAN.Size = New System.Drawing.Size(104, 24)
        Me.chbCAN.TabIndex = 0
        Me.TT.SetToolTip(Me.chbCAN, "CAN Remote Connect")
        Me.chbCAN.UseVisualStyleBackColor = True
        '
        'tbCAN
        '
        Me.tbCAN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbCAN.Location = New System.Drawing.Point(0, 0)
        Me.tbCAN.MaxLength = 21
        Me.tbCAN.Name = "tbCAN"
        Me.tbCAN.Size = New System.Drawing.Size(100, 20)
        Me.tbCAN.TabIndex = 0
        Me.TT.SetToolTip(Me.tbCAN, "CAN Remote Server (IP:Port)")
        '
        'dgvConn
        '
        Me.dgvConn.AllowUserToAddRows = False
        Me.dgvConn.AllowUserToDeleteRows = False
        Me.dgvConn.AllowUserToResizeColumns = False
        Me.dgvConn.AllowUserToResizeRows = False
        Me.dgvConn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvConn.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvConn.ColumnHeadersHeight = 17
        Me.dgvConn.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvConn.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnConn_En, Me.ColumnConn_Protocol, Me.ColumnConn_IP, Me.ColumnConn_Port, Me.ColumnConn_MIN, Me.ColumnConn_MAX})
        Me.dgvConn.Location = New System.Drawing.Point(0, 0)
        Me.dgvConn.MultiSelect = False
        Me.dgvConn.Name = "dgvConn"
        Me.dgvConn.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.dgvConn.RowHeadersVisible = False
        Me.dgvConn.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvConn.RowTemplate.Height = 18
        Me.dgvConn.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvConn.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConn.Size = New System.Drawing.Size(240, 150)
        Me.dgvConn.TabIndex = 0
        '
        'ColumnConn_En
        '
        Me.ColumnConn_En.HeaderText = "#"
        Me.ColumnConn_En.Name = "ColumnConn_En"
        Me.ColumnConn_En.Width = 24
        '
        'ColumnConn_Protocol
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColumnConn_Protocol.DefaultCellStyle = DataGridViewCellStyle1
        Me.ColumnConn_Protocol.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.[Nothing]
        Me.ColumnConn_Protocol.HeaderText = "Protocol"
        Me.ColumnConn_Protocol.Items.AddRange(New Object() {"NMEA", "BKM", "SyraVik", "Wialon"})
        Me.ColumnConn_Protocol.Name = "ColumnConn_Protocol"
        Me.ColumnConn_Protocol.ReadOnly = True
        Me.ColumnConn_Protocol.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnConn_Protocol.Width = 70
        '
        'ColumnConn_IP
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColumnConn_IP.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColumnConn_IP.HeaderText = "IP Address"
        Me.ColumnConn_IP.MaxInputLength = 15
        Me.ColumnConn_IP.Name = "ColumnConn_IP"
        Me.ColumnConn_IP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnConn_IP.Width = 80
        '
        'ColumnConn_Port
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColumnConn_Port.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColumnConn_Port.HeaderText = "Port"
        Me.ColumnConn_Port.MaxInputLength = 5
        Me.ColumnConn_Port.Name = "ColumnConn_Port"
        Me.ColumnConn_Port.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnConn_Port.Width = 40
        '
        'ColumnConn_MIN
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnConn_MIN.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColumnConn_MIN.HeaderText = "Min"
        Me.ColumnConn_MIN.MaxInputLength = 4
        Me.ColumnConn_MIN.Name = "ColumnConn_MIN"
        Me.ColumnConn_MIN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnConn_MIN.Width = 30
        '
        'ColumnConn_MAX
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnConn_MAX.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColumnConn_MAX.HeaderText = "Max"
        Me.ColumnConn_MAX.MaxInputLength = 4
        Me.ColumnConn_MAX.Name = "ColumnConn_MAX"
        Me.ColumnConn_MAX.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnConn_MAX.Width = 30
        '
        'dgvGSM
        '
        Me.dgvGSM.AllowUserToAddRows = False
        Me.dgvGSM.AllowUserToDeleteRows = False
        Me.dgvGSM.AllowUserToOrderColumns = True
        Me.dgvGSM.AllowUserToResizeColumns = False
        Me.dgvGSM.AllowUserToResizeRows = False
        Me.dgvGSM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvGSM.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvGSM.ColumnHeadersHeight = 17
        Me.dgvGSM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvGSM.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnGSM_En, Me.ColumnGSM_Name, Me.ColumnGSM_Phone})
        Me.dgvGSM.Location = New System.Drawing.Point(0, 0)
        Me.dgvGSM.MultiSelect = False
        Me.dgvGSM.Name = "dgvGSM"
        Me.dgvGSM.RowHeadersVisible = False
        Me.dgvGSM.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvGSM.RowTemplate.Height = 18
        Me.dgvGSM.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvGSM.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvGSM.Size = New System.Drawing.Size(240, 150)
        Me.dgvGSM.TabIndex = 0
        '
        'ColumnGSM_En
        '
        Me.ColumnGSM_En.HeaderText = "#"
        Me.ColumnGSM_En.Name = "ColumnGSM_En"
        '
        'ColumnGSM_Name
        '
        Me.ColumnGSM_Name.HeaderText = "Name"
        Me.ColumnGSM_Name.MaxInputLength = 15
        Me.ColumnGSM_Name.Name = "ColumnGSM_Name"
        Me.ColumnGSM_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnGSM_Phone
        '
        Me.ColumnGSM_Phone.HeaderText = "Phone"
        Me.ColumnGSM_Phone.MaxInputLength = 15
        Me.ColumnGSM_Phone.Name = "ColumnGSM_Phone"
        Me.ColumnGSM_Phone.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvLAN
        '
        Me.dgvLAN.AllowUserToAddRows = False
        Me.dgvLAN.AllowUserToDeleteRows = False
        Me.dgvLAN.AllowUserToOrderColumns = True
        Me.dgvLAN.AllowUserToResizeColumns = False
        Me.dgvLAN.AllowUserToResizeRows = False
        Me.dgvLAN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvLAN.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvLAN.ColumnHeadersVisible = False
        Me.dgvLAN.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnLAN_Val, Me.ColumnLAN_IP})
        Me.dgvLAN.Location = New System.Drawing.Point(0, 0)
        Me.dgvLAN.MultiSelect = False
        Me.dgvLAN.Name = "dgvLAN"
        Me.dgvLAN.RowHeadersVisible = False
        Me.dgvLAN.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvLAN.RowTemplate.Height = 14
        Me.dgvLAN.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvLAN.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLAN.Size = New System.Drawing.Size(240, 150)
        Me.dgvLAN.TabIndex = 0
        '
        'ColumnLAN_Val
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        Me.ColumnLAN_Val.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColumnLAN_Val.Frozen = True
        Me.ColumnLAN_Val.HeaderText = "Value"
        Me.ColumnLAN_Val.MaxInputLength = 16
        Me.ColumnLAN_Val.Name = "ColumnLAN_Val"
        Me.ColumnLAN_Val.ReadOnly = True
        '
        'ColumnLAN_IP
        '
        Me.ColumnLAN_IP.HeaderText = "IP"
        Me.ColumnLAN_IP.MaxInputLength = 15
        Me.ColumnLAN_IP.Name = "ColumnLAN_IP"
        Me.ColumnLAN_IP.ReadOnly = True
        Me.ColumnLAN_IP.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnLAN_IP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ctsMain
        '
        Me.ctsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiRefresh, Me.tsmiUpdate})
        Me.ctsMain.Name = "CTS"
        Me.ctsMain.Size = New System.Drawing.Size(124, 48)
        '
        'tsmiRefresh
        '
        Me.tsmiRefresh.Name = "tsmiRefresh"
        Me.tsmiRefresh.Size = New System.Drawing.Size(123, 22)
        Me.tsmiRefresh.Text = "Refresh"
        Me.tsmiRefresh.ToolTipText = "Refresh settings remote device"
        '
        'tsmiUpdate
        '
        Me.tsmiUpdate.Name = "tsmiUpdate"
        Me.tsmiUpdate.Size = New System.Drawing.Size(123, 22)
        Me.tsmiUpdate.Text = "Update"
        Me.tsmiUpdate.ToolTipText = "Update settings remote device"
        '
        'p
        '
        Me.p.AutoScroll = True
        Me.p.AutoSize = True
        Me.p.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.p.BackColor = System.Drawing.SystemColors.ControlLight
        Me.p.Dock = System.Windows.Forms.DockStyle.Fill
        Me.p.Location = New System.Drawing.Point(0, 0)
        Me.p.Margin = New System.Windows.Forms.Padding(0)
        Me.p.Name = "p"
        Me.p.Size = New System.Drawing.Size(200, 100)
        Me.p.TabIndex = 0
        '
        'tbGPS
        '
        Me.tbGPS.Location = New System.Drawing.Point(0, 0)
        Me.tbGPS.Name = "tbGPS"
        Me.tbGPS.Size = New System.Drawing.Size(100, 20)
        Me.tbGPS.TabIndex = 0
        '
        'lvNNDs
        '
        Me.lvNNDs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chNNDs, Me.chName, Me.chVerApp, Me.chVerBoot, Me.chPCB, Me.chMCU, Me.chSerial})
        Me.lvNNDs.FullRowSelect = True
        Me.lvNNDs.GridLines = True
        Me.lvNNDs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvNNDs.HoverSelection = True
        Me.lvNNDs.Location = New System.Drawing.Point(0, 0)
        Me.lvNNDs.MultiSelect = False
        Me.lvNNDs.Name = "lvNNDs"
        Me.lvNNDs.ShowGroups = False
        Me.lvNNDs.Size = New System.Drawing.Size(121, 97)
        Me.lvNNDs.TabIndex = 0
        Me.lvNNDs.UseCompatibleStateImageBehavior = False
        Me.lvNNDs.View = System.Windows.Forms.View.Details
        '
        'chNNDs
        '
        Me.chNNDs.Text = "#"
        Me.chNNDs.Width = 30
        '
        'chName
        '
        Me.chName.Text = "Name"
        Me.chName.Width = 10
        '
        'chVerApp
        '
        Me.chVerApp.Text = "App"
        Me.chVerApp.Width = 20
        '
        'chVerBoot
        '
        Me.chVerBoot.Text = "Boot"
        Me.chVerBoot.Width = 20
        '
        'chPCB
        '
        Me.chPCB.Text = "PCB"
        '
        'chMCU
        '
        Me.chMCU.Text = "¤"
        '
        'chSerial
        '
        Me.chSerial.Text = "Serial"
        Me.chSerial.Width = 30
        '
        'tabSockFiles
        '
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        CType(Me.dgvConn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvGSM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLAN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctsMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbFiles As System.Windows.Forms.ComboBox
    Friend WithEvents gbFiles As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lvFiles As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents btnConnect As System.Windows.Forms.CheckBox
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents dgvConn As System.Windows.Forms.DataGridView
    Friend WithEvents dgvGSM As System.Windows.Forms.DataGridView
    Friend WithEvents dgvLAN As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnGSM_En As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnGSM_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnGSM_Phone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctsMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents p As System.Windows.Forms.Panel
    Friend WithEvents ColumnLAN_Val As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLAN_IP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConn_En As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnConn_Protocol As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ColumnConn_IP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConn_Port As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConn_MIN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConn_MAX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chbCAN As System.Windows.Forms.CheckBox
    Friend WithEvents tbCAN As System.Windows.Forms.TextBox
    Friend WithEvents tbGPS As System.Windows.Forms.TextBox
    Friend WithEvents lvNNDs As System.Windows.Forms.ListView
    Friend WithEvents chNNDs As System.Windows.Forms.ColumnHeader
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chVerApp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chVerBoot As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerial As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPCB As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMCU As System.Windows.Forms.ColumnHeader
End Class
