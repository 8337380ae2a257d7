<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessages
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessages))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSBStartStop = New System.Windows.Forms.ToolStripButton()
        Me.TSBClear = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLCAN = New System.Windows.Forms.ToolStripLabel()
        Me.TSCBCAN = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLInterval = New System.Windows.Forms.ToolStripLabel()
        Me.TSCBInterval = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBOpenMessageList = New System.Windows.Forms.ToolStripButton()
        Me.TSBSaveMessageList = New System.Windows.Forms.ToolStripButton()
        Me.TSBDeleteMessageRow = New System.Windows.Forms.ToolStripButton()
        Me.TSBAddMessageRow = New System.Windows.Forms.ToolStripButton()
        Me.TSBOpenMsgForm = New System.Windows.Forms.ToolStripButton()
        Me.TSBStartAllSendMess = New System.Windows.Forms.ToolStripButton()
        Me.TSBStopAllSendMess = New System.Windows.Forms.ToolStripButton()
        Me.TSBMessUp = New System.Windows.Forms.ToolStripButton()
        Me.TSBMessDown = New System.Windows.Forms.ToolStripButton()
        Me.TSBUpdateInfo = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.CAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Data = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Count = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Period = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Info = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Time = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Totalms = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PeriodArray = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChB_AutoClose = New System.Windows.Forms.CheckBox()
        Me.ChB_Transparent = New System.Windows.Forms.CheckBox()
        Me.ChB_OnTop = New System.Windows.Forms.CheckBox()
        Me.TimerBuffer = New System.Windows.Forms.Timer(Me.components)
        Me.ChBCANbyProtocol = New System.Windows.Forms.CheckBox()
        Me.ChBSAE1939 = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBStartStop, Me.TSBClear, Me.ToolStripSeparator1, Me.TSLCAN, Me.TSCBCAN, Me.ToolStripSeparator2, Me.TSLInterval, Me.TSCBInterval, Me.ToolStripSeparator3, Me.TSBOpenMessageList, Me.TSBSaveMessageList, Me.TSBDeleteMessageRow, Me.TSBAddMessageRow, Me.TSBOpenMsgForm, Me.TSBStartAllSendMess, Me.TSBStopAllSendMess, Me.TSBMessUp, Me.TSBMessDown, Me.TSBUpdateInfo})
        Me.ToolStrip1.Location = New System.Drawing.Point(9, 9)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(515, 25)
        Me.ToolStrip1.TabIndex = 44
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBStartStop
        '
        Me.TSBStartStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBStartStop.Image = My.Resources.Resources.PlayHS
        Me.TSBStartStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBStartStop.Name = "TSBStartStop"
        Me.TSBStartStop.Size = New System.Drawing.Size(23, 22)
        Me.TSBStartStop.Text = "Start"
        '
        'TSBClear
        '
        Me.TSBClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBClear.Image = My.Resources.Resources.EditClear16
        Me.TSBClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBClear.Name = "TSBClear"
        Me.TSBClear.Size = New System.Drawing.Size(23, 22)
        Me.TSBClear.Text = "Clear log grid"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSLCAN
        '
        Me.TSLCAN.Name = "TSLCAN"
        Me.TSLCAN.Size = New System.Drawing.Size(32, 22)
        Me.TSLCAN.Text = "CAN"
        '
        'TSCBCAN
        '
        Me.TSCBCAN.Items.AddRange(New Object() {"All", "1", "2", "3", "4"})
        Me.TSCBCAN.Name = "TSCBCAN"
        Me.TSCBCAN.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSLInterval
        '
        Me.TSLInterval.Name = "TSLInterval"
        Me.TSLInterval.Size = New System.Drawing.Size(46, 22)
        Me.TSLInterval.Text = "Interval"
        '
        'TSCBInterval
        '
        Me.TSCBInterval.Items.AddRange(New Object() {"100", "200", "300", "400", "500", "600", "700", "800", "900", "1000"})
        Me.TSCBInterval.Name = "TSCBInterval"
        Me.TSCBInterval.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TSBOpenMessageList
        '
        Me.TSBOpenMessageList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOpenMessageList.Image = My.Resources.Resources.openHS
        Me.TSBOpenMessageList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOpenMessageList.Name = "TSBOpenMessageList"
        Me.TSBOpenMessageList.Size = New System.Drawing.Size(23, 22)
        Me.TSBOpenMessageList.Text = "Open messages list"
        '
        'TSBSaveMessageList
        '
        Me.TSBSaveMessageList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBSaveMessageList.Image = My.Resources.Resources.saveHS
        Me.TSBSaveMessageList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBSaveMessageList.Name = "TSBSaveMessageList"
        Me.TSBSaveMessageList.Size = New System.Drawing.Size(23, 22)
        Me.TSBSaveMessageList.Text = "Save messages list"
        '
        'TSBDeleteMessageRow
        '
        Me.TSBDeleteMessageRow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDeleteMessageRow.Image = My.Resources.Resources.icon_minus16
        Me.TSBDeleteMessageRow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDeleteMessageRow.Name = "TSBDeleteMessageRow"
        Me.TSBDeleteMessageRow.Size = New System.Drawing.Size(23, 22)
        Me.TSBDeleteMessageRow.Text = "Delete message"
        '
        'TSBAddMessageRow
        '
        Me.TSBAddMessageRow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBAddMessageRow.Image = My.Resources.Resources.icon_plus16
        Me.TSBAddMessageRow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBAddMessageRow.Name = "TSBAddMessageRow"
        Me.TSBAddMessageRow.Size = New System.Drawing.Size(23, 22)
        Me.TSBAddMessageRow.Text = "Add message"
        '
        'TSBOpenMsgForm
        '
        Me.TSBOpenMsgForm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOpenMsgForm.Image = My.Resources.Resources.compare
        Me.TSBOpenMsgForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOpenMsgForm.Name = "TSBOpenMsgForm"
        Me.TSBOpenMsgForm.Size = New System.Drawing.Size(23, 22)
        Me.TSBOpenMsgForm.Text = "Open message object"
        Me.TSBOpenMsgForm.ToolTipText = "Open message object"
        '
        'TSBStartAllSendMess
        '
        Me.TSBStartAllSendMess.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBStartAllSendMess.Image = My.Resources.Resources.playback_play
        Me.TSBStartAllSendMess.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBStartAllSendMess.Name = "TSBStartAllSendMess"
        Me.TSBStartAllSendMess.Size = New System.Drawing.Size(23, 22)
        Me.TSBStartAllSendMess.Text = "Start all sending messages"
        '
        'TSBStopAllSendMess
        '
        Me.TSBStopAllSendMess.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBStopAllSendMess.Image = My.Resources.Resources.playback_stop
        Me.TSBStopAllSendMess.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBStopAllSendMess.Name = "TSBStopAllSendMess"
        Me.TSBStopAllSendMess.Size = New System.Drawing.Size(23, 22)
        Me.TSBStopAllSendMess.Text = "Stop all sending messages"
        '
        'TSBMessUp
        '
        Me.TSBMessUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMessUp.Image = My.Resources.Resources.arrowUp
        Me.TSBMessUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMessUp.Name = "TSBMessUp"
        Me.TSBMessUp.Size = New System.Drawing.Size(23, 22)
        Me.TSBMessUp.Text = "Selected message up"
        '
        'TSBMessDown
        '
        Me.TSBMessDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMessDown.Image = My.Resources.Resources.arrowDown
        Me.TSBMessDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMessDown.Name = "TSBMessDown"
        Me.TSBMessDown.Size = New System.Drawing.Size(23, 22)
        Me.TSBMessDown.Text = "Selected message down"
        '
        'TSBUpdateInfo
        '
        Me.TSBUpdateInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBUpdateInfo.Image = My.Resources.Resources.update_16
        Me.TSBUpdateInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBUpdateInfo.Name = "TSBUpdateInfo"
        Me.TSBUpdateInfo.Size = New System.Drawing.Size(23, 22)
        Me.TSBUpdateInfo.Text = "Update info of sending messages"
        Me.TSBUpdateInfo.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 48)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(779, 390)
        Me.SplitContainer1.SplitterDistance = 259
        Me.SplitContainer1.TabIndex = 45
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CAN, Me.ID, Me.Data, Me.Count, Me.Period, Me.Info, Me.Time, Me.Totalms, Me.PeriodArray})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle14
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.Location = New System.Drawing.Point(3, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(772, 253)
        Me.DataGridView1.TabIndex = 2
        '
        'CAN
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CAN.DefaultCellStyle = DataGridViewCellStyle15
        Me.CAN.HeaderText = "CAN"
        Me.CAN.Name = "CAN"
        Me.CAN.ReadOnly = True
        Me.CAN.Width = 30
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'Data
        '
        Me.Data.HeaderText = "1  2  3  4  5  6  7  8"
        Me.Data.Name = "Data"
        Me.Data.ReadOnly = True
        Me.Data.Width = 190
        '
        'Count
        '
        Me.Count.HeaderText = "Count"
        Me.Count.Name = "Count"
        Me.Count.ReadOnly = True
        '
        'Period
        '
        Me.Period.HeaderText = "Period"
        Me.Period.Name = "Period"
        Me.Period.ReadOnly = True
        Me.Period.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Period.Width = 65
        '
        'Info
        '
        Me.Info.HeaderText = "Info"
        Me.Info.Name = "Info"
        Me.Info.ReadOnly = True
        Me.Info.Width = 270
        '
        'Time
        '
        Me.Time.HeaderText = "Time"
        Me.Time.Name = "Time"
        Me.Time.ReadOnly = True
        Me.Time.Visible = False
        Me.Time.Width = 170
        '
        'Totalms
        '
        Me.Totalms.HeaderText = "Total ms"
        Me.Totalms.Name = "Totalms"
        Me.Totalms.ReadOnly = True
        Me.Totalms.Visible = False
        '
        'PeriodArray
        '
        Me.PeriodArray.HeaderText = "Last periods"
        Me.PeriodArray.Name = "PeriodArray"
        Me.PeriodArray.ReadOnly = True
        Me.PeriodArray.Visible = False
        '
        'ChB_AutoClose
        '
        Me.ChB_AutoClose.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChB_AutoClose.Font = New System.Drawing.Font("Wingdings", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ChB_AutoClose.Location = New System.Drawing.Point(749, 9)
        Me.ChB_AutoClose.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_AutoClose.Name = "ChB_AutoClose"
        Me.ChB_AutoClose.Size = New System.Drawing.Size(14, 14)
        Me.ChB_AutoClose.TabIndex = 46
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
        Me.ChB_Transparent.Location = New System.Drawing.Point(763, 9)
        Me.ChB_Transparent.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_Transparent.Name = "ChB_Transparent"
        Me.ChB_Transparent.Size = New System.Drawing.Size(14, 14)
        Me.ChB_Transparent.TabIndex = 48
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
        Me.ChB_OnTop.Location = New System.Drawing.Point(777, 9)
        Me.ChB_OnTop.Margin = New System.Windows.Forms.Padding(0)
        Me.ChB_OnTop.Name = "ChB_OnTop"
        Me.ChB_OnTop.Size = New System.Drawing.Size(14, 14)
        Me.ChB_OnTop.TabIndex = 47
        Me.ChB_OnTop.Text = "/"
        Me.ChB_OnTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChB_OnTop.UseVisualStyleBackColor = True
        '
        'TimerBuffer
        '
        '
        'ChBCANbyProtocol
        '
        Me.ChBCANbyProtocol.AutoSize = True
        Me.ChBCANbyProtocol.Location = New System.Drawing.Point(527, 17)
        Me.ChBCANbyProtocol.Name = "ChBCANbyProtocol"
        Me.ChBCANbyProtocol.Size = New System.Drawing.Size(101, 17)
        Me.ChBCANbyProtocol.TabIndex = 49
        Me.ChBCANbyProtocol.Text = "SyraVik Protocol"
        Me.ChBCANbyProtocol.UseVisualStyleBackColor = True
        '
        'ChBSAE1939
        '
        Me.ChBSAE1939.AutoSize = True
        Me.ChBSAE1939.Location = New System.Drawing.Point(634, 17)
        Me.ChBSAE1939.Name = "ChBSAE1939"
        Me.ChBSAE1939.Size = New System.Drawing.Size(71, 17)
        Me.ChBSAE1939.TabIndex = 50
        Me.ChBSAE1939.Text = "SAE1939"
        Me.ChBSAE1939.UseVisualStyleBackColor = True
        '
        'frmMessages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 443)
        Me.Controls.Add(Me.ChBSAE1939)
        Me.Controls.Add(Me.ChBCANbyProtocol)
        Me.Controls.Add(Me.ChB_AutoClose)
        Me.Controls.Add(Me.ChB_Transparent)
        Me.Controls.Add(Me.ChB_OnTop)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(816, 5000)
        Me.Name = "frmMessages"
        Me.Text = "Messages"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TSBStartStop As ToolStripButton
    Friend WithEvents TSBOpenMessageList As ToolStripButton
    Friend WithEvents TSBSaveMessageList As ToolStripButton
    Friend WithEvents TSBAddMessageRow As ToolStripButton
    Friend WithEvents TSBDeleteMessageRow As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSLCAN As ToolStripLabel
    Friend WithEvents TSCBCAN As ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSLInterval As ToolStripLabel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents ChB_AutoClose As CheckBox
    Friend WithEvents ChB_Transparent As CheckBox
    Friend WithEvents ChB_OnTop As CheckBox
    Friend WithEvents TimerBuffer As Timer
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSBClear As ToolStripButton
    Friend WithEvents TSBOpenMsgForm As ToolStripButton
    Friend WithEvents TSBStopAllSendMess As ToolStripButton
    Friend WithEvents TSBStartAllSendMess As ToolStripButton
    Friend WithEvents TSBMessUp As ToolStripButton
    Friend WithEvents TSBMessDown As ToolStripButton
    Public WithEvents TSCBInterval As ToolStripComboBox
    Friend WithEvents CAN As DataGridViewTextBoxColumn
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents Data As DataGridViewTextBoxColumn
    Friend WithEvents Count As DataGridViewTextBoxColumn
    Friend WithEvents Period As DataGridViewTextBoxColumn
    Friend WithEvents Info As DataGridViewTextBoxColumn
    Friend WithEvents Time As DataGridViewTextBoxColumn
    Friend WithEvents Totalms As DataGridViewTextBoxColumn
    Friend WithEvents PeriodArray As DataGridViewTextBoxColumn
    Friend WithEvents TSBUpdateInfo As ToolStripButton
    Friend WithEvents ChBCANbyProtocol As CheckBox
    Friend WithEvents ChBSAE1939 As CheckBox
End Class
