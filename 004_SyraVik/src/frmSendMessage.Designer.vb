<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendMessage))
        Me.btnStartStop = New System.Windows.Forms.Button()
        Me.mtbData = New System.Windows.Forms.MaskedTextBox()
        Me.lblData = New System.Windows.Forms.Label()
        Me.ChB_AutoClose = New System.Windows.Forms.CheckBox()
        Me.ChB_Transparent = New System.Windows.Forms.CheckBox()
        Me.ChB_OnTop = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.TSSL1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CheckBoxGateway = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSyraVikProtocol = New System.Windows.Forms.CheckBox()
        Me.TextBoxPeriod = New System.Windows.Forms.TextBox()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.TextBoxID = New System.Windows.Forms.TextBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.TextBoxCAN = New System.Windows.Forms.TextBox()
        Me.lblCAN = New System.Windows.Forms.Label()
        Me.TextBoxCount = New System.Windows.Forms.TextBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.CheckBoxGateway2 = New System.Windows.Forms.CheckBox()
        Me.ComboBoxGW2Priority = New System.Windows.Forms.ComboBox()
        Me.lblGW2Priority = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStartStop
        '
        Me.btnStartStop.BackColor = System.Drawing.Color.Transparent
        Me.btnStartStop.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnStartStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnStartStop.Location = New System.Drawing.Point(182, 70)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Size = New System.Drawing.Size(67, 23)
        Me.btnStartStop.TabIndex = 0
        Me.btnStartStop.Text = ">"
        Me.btnStartStop.UseVisualStyleBackColor = False
        '
        'mtbData
        '
        Me.mtbData.Location = New System.Drawing.Point(3, 64)
        Me.mtbData.Mask = "AA AA AA AA AA AA AA AA"
        Me.mtbData.Name = "mtbData"
        Me.mtbData.Size = New System.Drawing.Size(154, 20)
        Me.mtbData.TabIndex = 1
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Location = New System.Drawing.Point(3, 48)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(33, 13)
        Me.lblData.TabIndex = 2
        Me.lblData.Text = "Data:"
        '
        'ChB_AutoClose
        '
        Me.ChB_AutoClose.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_AutoClose.Font = New System.Drawing.Font("Wingdings", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ChB_AutoClose.Location = New System.Drawing.Point(221, 2)
        Me.ChB_AutoClose.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_AutoClose.Name = "ChB_AutoClose"
        Me.ChB_AutoClose.Size = New System.Drawing.Size(14, 14)
        Me.ChB_AutoClose.TabIndex = 49
        Me.ChB_AutoClose.Text = "u"
        Me.ChB_AutoClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_AutoClose.UseVisualStyleBackColor = True
        '
        'ChB_Transparent
        '
        Me.ChB_Transparent.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_Transparent.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_Transparent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChB_Transparent.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChB_Transparent.Location = New System.Drawing.Point(235, 2)
        Me.ChB_Transparent.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_Transparent.Name = "ChB_Transparent"
        Me.ChB_Transparent.Size = New System.Drawing.Size(14, 14)
        Me.ChB_Transparent.TabIndex = 51
        Me.ChB_Transparent.Text = "#"
        Me.ChB_Transparent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_Transparent.UseVisualStyleBackColor = False
        '
        'ChB_OnTop
        '
        Me.ChB_OnTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_OnTop.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_OnTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChB_OnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChB_OnTop.Location = New System.Drawing.Point(249, 2)
        Me.ChB_OnTop.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_OnTop.Name = "ChB_OnTop"
        Me.ChB_OnTop.Size = New System.Drawing.Size(14, 14)
        Me.ChB_OnTop.TabIndex = 50
        Me.ChB_OnTop.Text = "/"
        Me.ChB_OnTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_OnTop.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSSL1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 124)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(266, 22)
        Me.StatusStrip1.TabIndex = 52
        Me.StatusStrip1.Text = "StatusStripBottom"
        '
        'TSSL1
        '
        Me.TSSL1.Name = "TSSL1"
        Me.TSSL1.Size = New System.Drawing.Size(118, 17)
        Me.TSSL1.Text = "18FE6CEE | Скорость"
        '
        'CheckBoxGateway
        '
        Me.CheckBoxGateway.AutoSize = True
        Me.CheckBoxGateway.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.CheckBoxGateway.Location = New System.Drawing.Point(3, 88)
        Me.CheckBoxGateway.Name = "CheckBoxGateway"
        Me.CheckBoxGateway.Size = New System.Drawing.Size(68, 17)
        Me.CheckBoxGateway.TabIndex = 53
        Me.CheckBoxGateway.Text = "Gateway"
        Me.CheckBoxGateway.UseVisualStyleBackColor = True
        '
        'CheckBoxSyraVikProtocol
        '
        Me.CheckBoxSyraVikProtocol.AutoSize = True
        Me.CheckBoxSyraVikProtocol.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.CheckBoxSyraVikProtocol.Location = New System.Drawing.Point(76, 88)
        Me.CheckBoxSyraVikProtocol.Name = "CheckBoxSyraVikProtocol"
        Me.CheckBoxSyraVikProtocol.Size = New System.Drawing.Size(101, 17)
        Me.CheckBoxSyraVikProtocol.TabIndex = 54
        Me.CheckBoxSyraVikProtocol.Text = "SyraVik Protocol"
        Me.CheckBoxSyraVikProtocol.UseVisualStyleBackColor = True
        '
        'TextBoxPeriod
        '
        Me.TextBoxPeriod.Location = New System.Drawing.Point(182, 31)
        Me.TextBoxPeriod.MaxLength = 5
        Me.TextBoxPeriod.Name = "TextBoxPeriod"
        Me.TextBoxPeriod.Size = New System.Drawing.Size(67, 20)
        Me.TextBoxPeriod.TabIndex = 55
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Location = New System.Drawing.Point(179, 15)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(40, 13)
        Me.lblPeriod.TabIndex = 56
        Me.lblPeriod.Text = "Period:"
        '
        'TextBoxID
        '
        Me.TextBoxID.Location = New System.Drawing.Point(3, 22)
        Me.TextBoxID.MaxLength = 8
        Me.TextBoxID.Name = "TextBoxID"
        Me.TextBoxID.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxID.TabIndex = 57
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(3, 5)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(21, 13)
        Me.lblID.TabIndex = 58
        Me.lblID.Text = "ID:"
        '
        'TextBoxCAN
        '
        Me.TextBoxCAN.Location = New System.Drawing.Point(114, 22)
        Me.TextBoxCAN.MaxLength = 1
        Me.TextBoxCAN.Name = "TextBoxCAN"
        Me.TextBoxCAN.Size = New System.Drawing.Size(33, 20)
        Me.TextBoxCAN.TabIndex = 59
        '
        'lblCAN
        '
        Me.lblCAN.AutoSize = True
        Me.lblCAN.Location = New System.Drawing.Point(111, 5)
        Me.lblCAN.Name = "lblCAN"
        Me.lblCAN.Size = New System.Drawing.Size(32, 13)
        Me.lblCAN.TabIndex = 60
        Me.lblCAN.Text = "CAN:"
        '
        'TextBoxCount
        '
        Me.TextBoxCount.Location = New System.Drawing.Point(182, 74)
        Me.TextBoxCount.Name = "TextBoxCount"
        Me.TextBoxCount.Size = New System.Drawing.Size(67, 20)
        Me.TextBoxCount.TabIndex = 61
        Me.TextBoxCount.Visible = False
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(182, 58)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(35, 13)
        Me.lblCount.TabIndex = 62
        Me.lblCount.Text = "Count"
        Me.lblCount.Visible = False
        '
        'CheckBoxGateway2
        '
        Me.CheckBoxGateway2.AutoSize = True
        Me.CheckBoxGateway2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxGateway2.Location = New System.Drawing.Point(3, 104)
        Me.CheckBoxGateway2.Name = "CheckBoxGateway2"
        Me.CheckBoxGateway2.Size = New System.Drawing.Size(77, 17)
        Me.CheckBoxGateway2.TabIndex = 63
        Me.CheckBoxGateway2.Text = "Gateway 2"
        Me.CheckBoxGateway2.UseVisualStyleBackColor = True
        '
        'ComboBoxGW2Priority
        '
        Me.ComboBoxGW2Priority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGW2Priority.Enabled = False
        Me.ComboBoxGW2Priority.FormattingEnabled = True
        Me.ComboBoxGW2Priority.Items.AddRange(New Object() {"0", "1", "2", "3 master"})
        Me.ComboBoxGW2Priority.Location = New System.Drawing.Point(199, 99)
        Me.ComboBoxGW2Priority.MaxLength = 1
        Me.ComboBoxGW2Priority.Name = "ComboBoxGW2Priority"
        Me.ComboBoxGW2Priority.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxGW2Priority.TabIndex = 64
        '
        'lblGW2Priority
        '
        Me.lblGW2Priority.AutoSize = True
        Me.lblGW2Priority.Location = New System.Drawing.Point(155, 107)
        Me.lblGW2Priority.Name = "lblGW2Priority"
        Me.lblGW2Priority.Size = New System.Drawing.Size(38, 13)
        Me.lblGW2Priority.TabIndex = 65
        Me.lblGW2Priority.Text = "Priority"
        '
        'frmSendMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 146)
        Me.Controls.Add(Me.lblGW2Priority)
        Me.Controls.Add(Me.ComboBoxGW2Priority)
        Me.Controls.Add(Me.CheckBoxGateway2)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.TextBoxCount)
        Me.Controls.Add(Me.lblCAN)
        Me.Controls.Add(Me.TextBoxCAN)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.TextBoxID)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me.TextBoxPeriod)
        Me.Controls.Add(Me.CheckBoxSyraVikProtocol)
        Me.Controls.Add(Me.CheckBoxGateway)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ChB_AutoClose)
        Me.Controls.Add(Me.ChB_Transparent)
        Me.Controls.Add(Me.ChB_OnTop)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.mtbData)
        Me.Controls.Add(Me.btnStartStop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(282, 185)
        Me.Name = "frmSendMessage"
        Me.Text = "frmSendMessage"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStartStop As System.Windows.Forms.Button
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents ChB_AutoClose As System.Windows.Forms.CheckBox
    Friend WithEvents ChB_Transparent As System.Windows.Forms.CheckBox
    Friend WithEvents ChB_OnTop As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TSSL1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents lblCAN As System.Windows.Forms.Label
    Public WithEvents mtbData As System.Windows.Forms.MaskedTextBox
    Public WithEvents CheckBoxGateway As System.Windows.Forms.CheckBox
    Public WithEvents CheckBoxSyraVikProtocol As System.Windows.Forms.CheckBox
    Public WithEvents TextBoxPeriod As System.Windows.Forms.TextBox
    Public WithEvents TextBoxID As System.Windows.Forms.TextBox
    Public WithEvents TextBoxCAN As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCount As System.Windows.Forms.TextBox
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents CheckBoxGateway2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxGW2Priority As System.Windows.Forms.ComboBox
    Friend WithEvents lblGW2Priority As System.Windows.Forms.Label
End Class
