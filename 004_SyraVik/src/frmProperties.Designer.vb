<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProperties
    Inherits System.Windows.Forms.Form

    'Form переопределяет dispose для очистки списка компонентов.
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

    'Требуется для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbProperties = New System.Windows.Forms.TabControl()
        Me.tpModule = New System.Windows.Forms.TabPage()
        Me.lwTabModule = New System.Windows.Forms.ListView()
        Me.chIP = New System.Windows.Forms.ColumnHeader()
        Me.chInfo = New System.Windows.Forms.ColumnHeader()
        Me.tbProperties.SuspendLayout()
        Me.tpModule.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbProperties
        '
        Me.tbProperties.Controls.Add(Me.tpModule)
        Me.tbProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbProperties.Location = New System.Drawing.Point(0, 0)
        Me.tbProperties.Name = "tbProperties"
        Me.tbProperties.SelectedIndex = 0
        Me.tbProperties.Size = New System.Drawing.Size(383, 388)
        Me.tbProperties.TabIndex = 0
        '
        'tpModule
        '
        Me.tpModule.Controls.Add(Me.lwTabModule)
        Me.tpModule.Location = New System.Drawing.Point(4, 22)
        Me.tpModule.Name = "tpModule"
        Me.tpModule.Padding = New System.Windows.Forms.Padding(3)
        Me.tpModule.Size = New System.Drawing.Size(375, 362)
        Me.tpModule.TabIndex = 0
        Me.tpModule.Text = "Interface #1"
        Me.tpModule.UseVisualStyleBackColor = True
        '
        'lwTabModule
        '
        Me.lwTabModule.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lwTabModule.CheckBoxes = True
        Me.lwTabModule.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chIP, Me.chInfo})
        Me.lwTabModule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lwTabModule.FullRowSelect = True
        Me.lwTabModule.GridLines = True
        Me.lwTabModule.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lwTabModule.HoverSelection = True
        Me.lwTabModule.Location = New System.Drawing.Point(3, 3)
        Me.lwTabModule.MultiSelect = False
        Me.lwTabModule.Name = "lwTabModule"
        Me.lwTabModule.ShowGroups = False
        Me.lwTabModule.Size = New System.Drawing.Size(369, 356)
        Me.lwTabModule.TabIndex = 0
        Me.lwTabModule.UseCompatibleStateImageBehavior = False
        Me.lwTabModule.View = System.Windows.Forms.View.Details
        '
        'chIP
        '
        Me.chIP.Text = "IP Address"
        Me.chIP.Width = 177
        '
        'chInfo
        '
        Me.chInfo.Text = "Info"
        Me.chInfo.Width = 260
        '
        'frmProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(383, 388)
        Me.Controls.Add(Me.tbProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Properties"
        Me.tbProperties.ResumeLayout(False)
        Me.tpModule.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbProperties As System.Windows.Forms.TabControl
    Friend WithEvents tpModule As System.Windows.Forms.TabPage
    Friend WithEvents lwTabModule As System.Windows.Forms.ListView
    Friend WithEvents chIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInfo As System.Windows.Forms.ColumnHeader
End Class
