<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCAN
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckedListBox_CAN = New System.Windows.Forms.CheckedListBox()
        Me.ComboBox_SelectSPEED = New System.Windows.Forms.ComboBox()
        Me.Button_ChangeSPEED = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label_SPEED = New System.Windows.Forms.Label()
        Me.ComboBox_SelectPROTOCOL = New System.Windows.Forms.ComboBox()
        Me.Button_ChangePROTOCOL = New System.Windows.Forms.Button()
        Me.Label_PROTOCOL = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label_MODULE = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_SelectNUMBER = New System.Windows.Forms.TextBox()
        Me.Button_ChangeNUMBER = New System.Windows.Forms.Button()
        Me.Label_NUMBER = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckedListBox_CAN
        '
        Me.CheckedListBox_CAN.Location = New System.Drawing.Point(12, 12)
        Me.CheckedListBox_CAN.Name = "CheckedListBox_CAN"
        Me.CheckedListBox_CAN.Size = New System.Drawing.Size(246, 64)
        Me.CheckedListBox_CAN.TabIndex = 0
        '
        'ComboBox_SelectSPEED
        '
        Me.ComboBox_SelectSPEED.Location = New System.Drawing.Point(160, 142)
        Me.ComboBox_SelectSPEED.Name = "ComboBox_SelectSPEED"
        Me.ComboBox_SelectSPEED.Size = New System.Drawing.Size(82, 21)
        Me.ComboBox_SelectSPEED.TabIndex = 20
        Me.ComboBox_SelectSPEED.Text = "SPEED"
        '
        'Button_ChangeSPEED
        '
        Me.Button_ChangeSPEED.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_ChangeSPEED.Location = New System.Drawing.Point(138, 142)
        Me.Button_ChangeSPEED.Name = "Button_ChangeSPEED"
        Me.Button_ChangeSPEED.Size = New System.Drawing.Size(22, 20)
        Me.Button_ChangeSPEED.TabIndex = 19
        Me.Button_ChangeSPEED.Text = "..."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 144)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 16)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Boudrate:"
        '
        'Label_SPEED
        '
        Me.Label_SPEED.Location = New System.Drawing.Point(76, 144)
        Me.Label_SPEED.Name = "Label_SPEED"
        Me.Label_SPEED.Size = New System.Drawing.Size(60, 16)
        Me.Label_SPEED.TabIndex = 17
        Me.Label_SPEED.Text = "-"
        '
        'ComboBox_SelectPROTOCOL
        '
        Me.ComboBox_SelectPROTOCOL.Location = New System.Drawing.Point(160, 162)
        Me.ComboBox_SelectPROTOCOL.Name = "ComboBox_SelectPROTOCOL"
        Me.ComboBox_SelectPROTOCOL.Size = New System.Drawing.Size(82, 21)
        Me.ComboBox_SelectPROTOCOL.TabIndex = 23
        Me.ComboBox_SelectPROTOCOL.Text = "PROTOCOL"
        '
        'Button_ChangePROTOCOL
        '
        Me.Button_ChangePROTOCOL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_ChangePROTOCOL.Location = New System.Drawing.Point(138, 162)
        Me.Button_ChangePROTOCOL.Name = "Button_ChangePROTOCOL"
        Me.Button_ChangePROTOCOL.Size = New System.Drawing.Size(22, 20)
        Me.Button_ChangePROTOCOL.TabIndex = 22
        Me.Button_ChangePROTOCOL.Text = "..."
        '
        'Label_PROTOCOL
        '
        Me.Label_PROTOCOL.Location = New System.Drawing.Point(76, 164)
        Me.Label_PROTOCOL.Name = "Label_PROTOCOL"
        Me.Label_PROTOCOL.Size = New System.Drawing.Size(60, 16)
        Me.Label_PROTOCOL.TabIndex = 21
        Me.Label_PROTOCOL.Text = "-"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(20, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Protocol:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 16)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Module:"
        '
        'Label_MODULE
        '
        Me.Label_MODULE.Location = New System.Drawing.Point(76, 104)
        Me.Label_MODULE.Name = "Label_MODULE"
        Me.Label_MODULE.Size = New System.Drawing.Size(188, 16)
        Me.Label_MODULE.TabIndex = 29
        Me.Label_MODULE.Text = "-"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 16)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Number:"
        '
        'TextBox_SelectNUMBER
        '
        Me.TextBox_SelectNUMBER.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBox_SelectNUMBER.Location = New System.Drawing.Point(160, 122)
        Me.TextBox_SelectNUMBER.Name = "TextBox_SelectNUMBER"
        Me.TextBox_SelectNUMBER.Size = New System.Drawing.Size(28, 20)
        Me.TextBox_SelectNUMBER.TabIndex = 32
        Me.TextBox_SelectNUMBER.Text = "#"
        '
        'Button_ChangeNUMBER
        '
        Me.Button_ChangeNUMBER.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button_ChangeNUMBER.Location = New System.Drawing.Point(138, 122)
        Me.Button_ChangeNUMBER.Name = "Button_ChangeNUMBER"
        Me.Button_ChangeNUMBER.Size = New System.Drawing.Size(22, 20)
        Me.Button_ChangeNUMBER.TabIndex = 31
        Me.Button_ChangeNUMBER.Text = "..."
        '
        'Label_NUMBER
        '
        Me.Label_NUMBER.Location = New System.Drawing.Point(76, 124)
        Me.Label_NUMBER.Name = "Label_NUMBER"
        Me.Label_NUMBER.Size = New System.Drawing.Size(60, 16)
        Me.Label_NUMBER.TabIndex = 33
        Me.Label_NUMBER.Text = "-"
        '
        'frmCAN
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(274, 206)
        Me.Controls.Add(Me.Label_NUMBER)
        Me.Controls.Add(Me.Button_ChangeNUMBER)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label_MODULE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox_SelectPROTOCOL)
        Me.Controls.Add(Me.Button_ChangePROTOCOL)
        Me.Controls.Add(Me.Label_PROTOCOL)
        Me.Controls.Add(Me.ComboBox_SelectSPEED)
        Me.Controls.Add(Me.Button_ChangeSPEED)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label_SPEED)
        Me.Controls.Add(Me.CheckedListBox_CAN)
        Me.Controls.Add(Me.TextBox_SelectNUMBER)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCAN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCAN"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CheckedListBox_CAN As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button_ChangeSPEED As System.Windows.Forms.Button
    Friend WithEvents Label_SPEED As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SelectPROTOCOL As System.Windows.Forms.ComboBox
    Friend WithEvents Button_ChangePROTOCOL As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label_PROTOCOL As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SelectSPEED As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_MODULE As System.Windows.Forms.Label
    Friend WithEvents Label_NUMBER As System.Windows.Forms.Label
    Friend WithEvents TextBox_SelectNUMBER As System.Windows.Forms.TextBox
    Friend WithEvents Button_ChangeNUMBER As System.Windows.Forms.Button
End Class
