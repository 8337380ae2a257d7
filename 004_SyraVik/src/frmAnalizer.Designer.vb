<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnalizer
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tsbZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tstOBJ = New System.Windows.Forms.ToolStripTextBox()
        Me.tsbAddOBJ = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsslInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Analizer = New SyraVik.ctrlAnalizer()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpen, Me.tsbZoomIn, Me.tsbZoomOut, Me.tstOBJ, Me.tsbAddOBJ})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = My.Resources.openHS
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Text = "Open CAN log ..."
        '
        'tsbZoomIn
        '
        Me.tsbZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomIn.Image = My.Resources.icon_plus16
        Me.tsbZoomIn.Name = "tsbZoomIn"
        Me.tsbZoomIn.Text = "Zoom in"
        '
        'tsbZoomOut
        '
        Me.tsbZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomOut.Image = My.Resources.icon_minus16
        Me.tsbZoomOut.Name = "tsbZoomOut"
        Me.tsbZoomOut.Text = "Zoom out"
        '
        'tstOBJ
        '
        Me.tstOBJ.Name = "tstOBJ"
        Me.tstOBJ.Size = New System.Drawing.Size(60, 25)
        Me.tstOBJ.ToolTipText = "NND and OBJ in hex, e.g. 0A05"
        '
        'tsbAddOBJ
        '
        Me.tsbAddOBJ.Name = "tsbAddOBJ"
        Me.tsbAddOBJ.Text = "Add"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslInfo})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'tsslInfo
        '
        Me.tsslInfo.Name = "tsslInfo"
        '
        'Analizer
        '
        Me.Analizer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Analizer.Name = "Analizer"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "CAN log files (*.CAN)|*.CAN|All files (*.*)|*.*"
        '
        'frmAnalizer
        '
        Me.ClientSize = New System.Drawing.Size(800, 400)
        Me.Controls.Add(Me.Analizer)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmAnalizer"
        Me.Text = "Analizer"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tstOBJ As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbAddOBJ As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Analizer As SyraVik.ctrlAnalizer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
