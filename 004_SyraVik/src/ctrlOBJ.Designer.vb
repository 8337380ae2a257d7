Partial Class ctrlOBJ
    Inherits System.Windows.Forms.UserControl

    'UserControl реализует метод Dispose для очистки списка компонентов.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox_OBJ_Name As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox_OBJ_Cross As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox_Finder As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox_Cross As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox_OBJ_Status As System.Windows.Forms.GroupBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox_OBJ_Value As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox_Value As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox_OBJ_ValueEdit As System.Windows.Forms.GroupBox
    Friend WithEvents Button_State As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown_Status As System.Windows.Forms.NumericUpDown
    Friend WithEvents ContextMenuStrip_Status As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveStatusAsDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreStatusDefaultSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreStatusFactorySettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip_Value As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveValueAsDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreValueFactorySettingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreValueDefaultSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip_Cross As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteCrossToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreCrossFactorySettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChB_Transparent As System.Windows.Forms.CheckBox
    Friend WithEvents ChB_OnTop As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlOBJ))
        Me.TextBox_OBJ_Name = New System.Windows.Forms.TextBox()
        Me.GroupBox_OBJ_Cross = New System.Windows.Forms.GroupBox()
        Me.PictureBox_Finder = New System.Windows.Forms.PictureBox()
        Me.ListBox_Cross = New System.Windows.Forms.ListBox()
        Me.GroupBox_OBJ_Status = New System.Windows.Forms.GroupBox()
        Me.Button_State = New System.Windows.Forms.CheckBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox_OBJ_Value = New System.Windows.Forms.GroupBox()
        Me.ListBox_Value = New System.Windows.Forms.ListBox()
        Me.NumericUpDown_Status = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox_OBJ_ValueEdit = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStrip_Value = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveValueAsDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreValueDefaultSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreValueFactorySettingToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip_Status = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveStatusAsDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreStatusDefaultSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreStatusFactorySettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip_Cross = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteCrossToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreCrossFactorySettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChB_Transparent = New System.Windows.Forms.CheckBox()
        Me.ChB_OnTop = New System.Windows.Forms.CheckBox()
        Me.GroupBox_OBJ_Cross.SuspendLayout()
        CType(Me.PictureBox_Finder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_OBJ_Value.SuspendLayout()
        CType(Me.NumericUpDown_Status, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_Value.SuspendLayout()
        Me.ContextMenuStrip_Status.SuspendLayout()
        Me.ContextMenuStrip_Cross.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox_OBJ_Name
        '
        Me.TextBox_OBJ_Name.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_OBJ_Name.Enabled = False
        Me.TextBox_OBJ_Name.Location = New System.Drawing.Point(2, 182)
        Me.TextBox_OBJ_Name.Name = "TextBox_OBJ_Name"
        Me.TextBox_OBJ_Name.ReadOnly = True
        Me.TextBox_OBJ_Name.Size = New System.Drawing.Size(126, 20)
        Me.TextBox_OBJ_Name.TabIndex = 26
        '
        'GroupBox_OBJ_Cross
        '
        Me.GroupBox_OBJ_Cross.Controls.Add(Me.PictureBox_Finder)
        Me.GroupBox_OBJ_Cross.Controls.Add(Me.ListBox_Cross)
        Me.GroupBox_OBJ_Cross.Enabled = False
        Me.GroupBox_OBJ_Cross.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_OBJ_Cross.Location = New System.Drawing.Point(88, 15)
        Me.GroupBox_OBJ_Cross.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox_OBJ_Cross.Name = "GroupBox_OBJ_Cross"
        Me.GroupBox_OBJ_Cross.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox_OBJ_Cross.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox_OBJ_Cross.Size = New System.Drawing.Size(40, 74)
        Me.GroupBox_OBJ_Cross.TabIndex = 25
        Me.GroupBox_OBJ_Cross.TabStop = False
        Me.GroupBox_OBJ_Cross.Text = "cross"
        '
        'PictureBox_Finder
        '
        Me.PictureBox_Finder.Image = CType(resources.GetObject("PictureBox_Finder.Image"), System.Drawing.Image)
        Me.PictureBox_Finder.Location = New System.Drawing.Point(4, 42)
        Me.PictureBox_Finder.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox_Finder.Name = "PictureBox_Finder"
        Me.PictureBox_Finder.Size = New System.Drawing.Size(32, 28)
        Me.PictureBox_Finder.TabIndex = 25
        Me.PictureBox_Finder.TabStop = False
        '
        'ListBox_Cross
        '
        Me.ListBox_Cross.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ListBox_Cross.ItemHeight = 12
        Me.ListBox_Cross.Items.AddRange(New Object() {"-- --", "-- --"})
        Me.ListBox_Cross.Location = New System.Drawing.Point(4, 13)
        Me.ListBox_Cross.Margin = New System.Windows.Forms.Padding(0)
        Me.ListBox_Cross.Name = "ListBox_Cross"
        Me.ListBox_Cross.Size = New System.Drawing.Size(32, 28)
        Me.ListBox_Cross.TabIndex = 24
        '
        'GroupBox_OBJ_Status
        '
        Me.GroupBox_OBJ_Status.Enabled = False
        Me.GroupBox_OBJ_Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_OBJ_Status.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox_OBJ_Status.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox_OBJ_Status.Name = "GroupBox_OBJ_Status"
        Me.GroupBox_OBJ_Status.Size = New System.Drawing.Size(84, 132)
        Me.GroupBox_OBJ_Status.TabIndex = 24
        Me.GroupBox_OBJ_Status.TabStop = False
        Me.GroupBox_OBJ_Status.Text = "status"
        '
        'Button_State
        '
        Me.Button_State.Appearance = System.Windows.Forms.Appearance.Button
        Me.Button_State.Font = New System.Drawing.Font("Wingdings", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Button_State.Location = New System.Drawing.Point(87, 2)
        Me.Button_State.Margin = New System.Windows.Forms.Padding(0)
        Me.Button_State.Name = "Button_State"
        Me.Button_State.Size = New System.Drawing.Size(14, 14)
        Me.Button_State.TabIndex = 31
        Me.Button_State.Text = "u"
        Me.Button_State.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button_State.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'GroupBox_OBJ_Value
        '
        Me.GroupBox_OBJ_Value.Controls.Add(Me.ListBox_Value)
        Me.GroupBox_OBJ_Value.Controls.Add(Me.NumericUpDown_Status)
        Me.GroupBox_OBJ_Value.Enabled = False
        Me.GroupBox_OBJ_Value.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_OBJ_Value.Location = New System.Drawing.Point(88, 85)
        Me.GroupBox_OBJ_Value.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox_OBJ_Value.Name = "GroupBox_OBJ_Value"
        Me.GroupBox_OBJ_Value.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox_OBJ_Value.Size = New System.Drawing.Size(40, 49)
        Me.GroupBox_OBJ_Value.TabIndex = 28
        Me.GroupBox_OBJ_Value.TabStop = False
        '
        'ListBox_Value
        '
        Me.ListBox_Value.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ListBox_Value.ItemHeight = 12
        Me.ListBox_Value.Items.AddRange(New Object() {"-- --"})
        Me.ListBox_Value.Location = New System.Drawing.Point(4, 29)
        Me.ListBox_Value.Margin = New System.Windows.Forms.Padding(0)
        Me.ListBox_Value.Name = "ListBox_Value"
        Me.ListBox_Value.Size = New System.Drawing.Size(32, 16)
        Me.ListBox_Value.TabIndex = 24
        '
        'NumericUpDown_Status
        '
        Me.NumericUpDown_Status.CausesValidation = False
        Me.NumericUpDown_Status.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.NumericUpDown_Status.Hexadecimal = True
        Me.NumericUpDown_Status.Increment = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumericUpDown_Status.Location = New System.Drawing.Point(4, 10)
        Me.NumericUpDown_Status.Margin = New System.Windows.Forms.Padding(0)
        Me.NumericUpDown_Status.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDown_Status.Name = "NumericUpDown_Status"
        Me.NumericUpDown_Status.ReadOnly = True
        Me.NumericUpDown_Status.Size = New System.Drawing.Size(32, 18)
        Me.NumericUpDown_Status.TabIndex = 31
        Me.NumericUpDown_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox_OBJ_ValueEdit
        '
        Me.GroupBox_OBJ_ValueEdit.Enabled = False
        Me.GroupBox_OBJ_ValueEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox_OBJ_ValueEdit.Location = New System.Drawing.Point(2, 134)
        Me.GroupBox_OBJ_ValueEdit.Name = "GroupBox_OBJ_ValueEdit"
        Me.GroupBox_OBJ_ValueEdit.Size = New System.Drawing.Size(126, 46)
        Me.GroupBox_OBJ_ValueEdit.TabIndex = 29
        Me.GroupBox_OBJ_ValueEdit.TabStop = False
        Me.GroupBox_OBJ_ValueEdit.Text = "value"
        '
        'ContextMenuStrip_Value
        '
        Me.ContextMenuStrip_Value.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveValueAsDefaultToolStripMenuItem, Me.RestoreValueDefaultSettingToolStripMenuItem, Me.RestoreValueFactorySettingToolStripMenuItem1})
        Me.ContextMenuStrip_Value.Name = "ContextMenuStrip_Value"
        Me.ContextMenuStrip_Value.Size = New System.Drawing.Size(224, 70)
        '
        'SaveValueAsDefaultToolStripMenuItem
        '
        Me.SaveValueAsDefaultToolStripMenuItem.Image = CType(resources.GetObject("SaveValueAsDefaultToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveValueAsDefaultToolStripMenuItem.Name = "SaveValueAsDefaultToolStripMenuItem"
        Me.SaveValueAsDefaultToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.SaveValueAsDefaultToolStripMenuItem.Text = "Save ""Value"" as default"
        '
        'RestoreValueDefaultSettingToolStripMenuItem
        '
        Me.RestoreValueDefaultSettingToolStripMenuItem.Image = CType(resources.GetObject("RestoreValueDefaultSettingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RestoreValueDefaultSettingToolStripMenuItem.Name = "RestoreValueDefaultSettingToolStripMenuItem"
        Me.RestoreValueDefaultSettingToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.RestoreValueDefaultSettingToolStripMenuItem.Text = "Restore ""Value"" default setting"
        '
        'RestoreValueFactorySettingToolStripMenuItem1
        '
        Me.RestoreValueFactorySettingToolStripMenuItem1.Image = CType(resources.GetObject("RestoreValueFactorySettingToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RestoreValueFactorySettingToolStripMenuItem1.Name = "RestoreValueFactorySettingToolStripMenuItem1"
        Me.RestoreValueFactorySettingToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.RestoreValueFactorySettingToolStripMenuItem1.Text = "Restore ""Value"" factory setting"
        '
        'ContextMenuStrip_Status
        '
        Me.ContextMenuStrip_Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveStatusAsDefaultToolStripMenuItem, Me.RestoreStatusDefaultSettingToolStripMenuItem, Me.RestoreStatusFactorySettingToolStripMenuItem})
        Me.ContextMenuStrip_Status.Name = "ContextMenuStrip_Status"
        Me.ContextMenuStrip_Status.Size = New System.Drawing.Size(229, 70)
        '
        'SaveStatusAsDefaultToolStripMenuItem
        '
        Me.SaveStatusAsDefaultToolStripMenuItem.Image = CType(resources.GetObject("SaveStatusAsDefaultToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveStatusAsDefaultToolStripMenuItem.Name = "SaveStatusAsDefaultToolStripMenuItem"
        Me.SaveStatusAsDefaultToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveStatusAsDefaultToolStripMenuItem.Text = "Save ""Status"" as default"
        '
        'RestoreStatusDefaultSettingToolStripMenuItem
        '
        Me.RestoreStatusDefaultSettingToolStripMenuItem.Image = CType(resources.GetObject("RestoreStatusDefaultSettingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RestoreStatusDefaultSettingToolStripMenuItem.Name = "RestoreStatusDefaultSettingToolStripMenuItem"
        Me.RestoreStatusDefaultSettingToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.RestoreStatusDefaultSettingToolStripMenuItem.Text = "Restore ""Status"" default setting"
        '
        'RestoreStatusFactorySettingToolStripMenuItem
        '
        Me.RestoreStatusFactorySettingToolStripMenuItem.Image = CType(resources.GetObject("RestoreStatusFactorySettingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RestoreStatusFactorySettingToolStripMenuItem.Name = "RestoreStatusFactorySettingToolStripMenuItem"
        Me.RestoreStatusFactorySettingToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.RestoreStatusFactorySettingToolStripMenuItem.Text = "Restore ""Status"" factory setting"
        '
        'ContextMenuStrip_Cross
        '
        Me.ContextMenuStrip_Cross.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteCrossToolStripMenuItem, Me.RestoreCrossFactorySettingToolStripMenuItem})
        Me.ContextMenuStrip_Cross.Name = "ContextMenuStrip_Cross"
        Me.ContextMenuStrip_Cross.Size = New System.Drawing.Size(225, 48)
        '
        'DeleteCrossToolStripMenuItem
        '
        Me.DeleteCrossToolStripMenuItem.Image = CType(resources.GetObject("DeleteCrossToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteCrossToolStripMenuItem.Name = "DeleteCrossToolStripMenuItem"
        Me.DeleteCrossToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.DeleteCrossToolStripMenuItem.Text = "Delete ""Cross"""
        '
        'RestoreCrossFactorySettingToolStripMenuItem
        '
        Me.RestoreCrossFactorySettingToolStripMenuItem.Image = CType(resources.GetObject("RestoreCrossFactorySettingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RestoreCrossFactorySettingToolStripMenuItem.Name = "RestoreCrossFactorySettingToolStripMenuItem"
        Me.RestoreCrossFactorySettingToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.RestoreCrossFactorySettingToolStripMenuItem.Text = "Restore ""Cross"" factory setting"
        '
        'ChB_Transparent
        '
        Me.ChB_Transparent.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_Transparent.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_Transparent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChB_Transparent.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChB_Transparent.Location = New System.Drawing.Point(101, 2)
        Me.ChB_Transparent.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_Transparent.Name = "ChB_Transparent"
        Me.ChB_Transparent.Size = New System.Drawing.Size(14, 14)
        Me.ChB_Transparent.TabIndex = 36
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
        Me.ChB_OnTop.Location = New System.Drawing.Point(115, 2)
        Me.ChB_OnTop.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_OnTop.Name = "ChB_OnTop"
        Me.ChB_OnTop.Size = New System.Drawing.Size(14, 14)
        Me.ChB_OnTop.TabIndex = 36
        Me.ChB_OnTop.Text = "/"
        Me.ChB_OnTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_OnTop.UseVisualStyleBackColor = True
        '
        'ctrlOBJ
        '
        Me.Controls.Add(Me.ChB_OnTop)
        Me.Controls.Add(Me.ChB_Transparent)
        Me.Controls.Add(Me.GroupBox_OBJ_Cross)
        Me.Controls.Add(Me.GroupBox_OBJ_Value)
        Me.Controls.Add(Me.Button_State)
        Me.Controls.Add(Me.GroupBox_OBJ_ValueEdit)
        Me.Controls.Add(Me.TextBox_OBJ_Name)
        Me.Controls.Add(Me.GroupBox_OBJ_Status)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ctrlOBJ"
        Me.Size = New System.Drawing.Size(129, 203)
        Me.GroupBox_OBJ_Cross.ResumeLayout(False)
        CType(Me.PictureBox_Finder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_OBJ_Value.ResumeLayout(False)
        CType(Me.NumericUpDown_Status, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_Value.ResumeLayout(False)
        Me.ContextMenuStrip_Status.ResumeLayout(False)
        Me.ContextMenuStrip_Cross.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
