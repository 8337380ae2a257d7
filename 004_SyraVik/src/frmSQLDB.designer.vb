<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLDB
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLDB))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOldNND = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNewNND = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBootVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAPPver = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDate01 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDate02 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLogin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colErrors = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colType, Me.colOldNND, Me.colNewNND, Me.colSerial, Me.colMN, Me.colBootVer, Me.colAPPver, Me.colDate01, Me.colDate02, Me.colTimestamp, Me.colLogin, Me.colErrors, Me.colAction})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 12)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.Size = New System.Drawing.Size(1071, 292)
        Me.DataGridView1.TabIndex = 0
        '
        'colType
        '
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        '
        'colOldNND
        '
        Me.colOldNND.HeaderText = "Old NND"
        Me.colOldNND.Name = "colOldNND"
        Me.colOldNND.ReadOnly = True
        '
        'colNewNND
        '
        Me.colNewNND.HeaderText = "New NND"
        Me.colNewNND.Name = "colNewNND"
        Me.colNewNND.ReadOnly = True
        '
        'colSerial
        '
        Me.colSerial.HeaderText = "Serial number"
        Me.colSerial.Name = "colSerial"
        Me.colSerial.ReadOnly = True
        '
        'colMN
        '
        Me.colMN.HeaderText = "Manufacture number"
        Me.colMN.Name = "colMN"
        Me.colMN.ReadOnly = True
        '
        'colBootVer
        '
        Me.colBootVer.HeaderText = "Boot ver."
        Me.colBootVer.Name = "colBootVer"
        Me.colBootVer.ReadOnly = True
        '
        'colAPPver
        '
        Me.colAPPver.HeaderText = "App ver."
        Me.colAPPver.Name = "colAPPver"
        Me.colAPPver.ReadOnly = True
        '
        'colDate01
        '
        Me.colDate01.HeaderText = "Date #1"
        Me.colDate01.Name = "colDate01"
        Me.colDate01.ReadOnly = True
        '
        'colDate02
        '
        Me.colDate02.HeaderText = "Date #2"
        Me.colDate02.Name = "colDate02"
        Me.colDate02.ReadOnly = True
        '
        'colTimestamp
        '
        Me.colTimestamp.HeaderText = "Timestamp"
        Me.colTimestamp.Name = "colTimestamp"
        Me.colTimestamp.ReadOnly = True
        '
        'colLogin
        '
        Me.colLogin.HeaderText = "Login"
        Me.colLogin.Name = "colLogin"
        Me.colLogin.ReadOnly = True
        '
        'colErrors
        '
        Me.colErrors.HeaderText = "Error"
        Me.colErrors.Name = "colErrors"
        Me.colErrors.ReadOnly = True
        '
        'colAction
        '
        Me.colAction.HeaderText = "Action"
        Me.colAction.Name = "colAction"
        Me.colAction.ReadOnly = True
        '
        'frmSQLDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1568, 450)
        Me.Controls.Add(Me.DataGridView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSQLDB"
        Me.Text = "Controller history"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents colType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOldNND As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNewNND As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSerial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBootVer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAPPver As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDate01 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDate02 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimestamp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLogin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colErrors As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAction As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
