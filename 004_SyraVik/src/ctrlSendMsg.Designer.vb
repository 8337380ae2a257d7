<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlSendMsg
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                StopAll()
                If components IsNot Nothing Then components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ColumnStart = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ColumnCAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnData = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnGate = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnCANProtocol = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnGate2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnPriority = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnStart, Me.ColumnCAN, Me.ColumnID, Me.ColumnData, Me.ColumnPeriod, Me.ColumnName, Me.ColumnGate, Me.ColumnCANProtocol, Me.ColumnGate2, Me.ColumnPriority})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(560, 150)
        Me.DataGridView1.TabIndex = 0
        '
        'Columns
        '
        Me.ColumnStart.HeaderText = ""
        Me.ColumnStart.Name = "ColumnStart"
        Me.ColumnStart.Width = 24
        Me.ColumnCAN.HeaderText = "CAN"
        Me.ColumnCAN.Name = "ColumnCAN"
        Me.ColumnCAN.Width = 36
        Me.ColumnID.HeaderText = "ID"
        Me.ColumnID.Name = "ColumnID"
        Me.ColumnID.Width = 72
        Me.ColumnData.HeaderText = "Data"
        Me.ColumnData.Name = "ColumnData"
        Me.ColumnData.Width = 150
        Me.ColumnPeriod.HeaderText = "Period"
        Me.ColumnPeriod.Name = "ColumnPeriod"
        Me.ColumnPeriod.Width = 48
        Me.ColumnName.HeaderText = "Name"
        Me.ColumnName.Name = "ColumnName"
        Me.ColumnGate.HeaderText = "GW"
        Me.ColumnGate.Name = "ColumnGate"
        Me.ColumnGate.Width = 32
        Me.ColumnCANProtocol.HeaderText = "Pr"
        Me.ColumnCANProtocol.Name = "ColumnCANProtocol"
        Me.ColumnCANProtocol.Width = 32
        Me.ColumnGate2.HeaderText = "GW2"
        Me.ColumnGate2.Name = "ColumnGate2"
        Me.ColumnGate2.Width = 32
        Me.ColumnPriority.HeaderText = "Pri"
        Me.ColumnPriority.Name = "ColumnPriority"
        Me.ColumnPriority.Width = 32
        '
        'ctrlSendMsg
        '
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "ctrlSendMsg"
        Me.Size = New System.Drawing.Size(560, 150)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnStart As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ColumnCAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnData As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnPeriod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnGate As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnCANProtocol As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnGate2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnPriority As System.Windows.Forms.DataGridViewCheckBoxColumn

End Class
