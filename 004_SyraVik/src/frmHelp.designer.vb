Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHelp))
        Me.lblHelpText = New System.Windows.Forms.Label()
        Me.PicAlt = New System.Windows.Forms.PictureBox()
        Me.PicShift = New System.Windows.Forms.PictureBox()
        Me.PicMMB = New System.Windows.Forms.PictureBox()
        CType(Me.PicAlt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicShift, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicMMB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHelpText
        '
        Me.lblHelpText.AutoSize = True
        Me.lblHelpText.Location = New System.Drawing.Point(77, 9)
        Me.lblHelpText.MaximumSize = New System.Drawing.Size(490, 0)
        Me.lblHelpText.Name = "lblHelpText"
        Me.lblHelpText.Size = New System.Drawing.Size(39, 13)
        Me.lblHelpText.TabIndex = 0
        Me.lblHelpText.Text = "Label1"
        '
        'PicAlt
        '
        Me.PicAlt.Image = CType(resources.GetObject("PicAlt.Image"), System.Drawing.Image)
        Me.PicAlt.Location = New System.Drawing.Point(3, 45)
        Me.PicAlt.Name = "PicAlt"
        Me.PicAlt.Size = New System.Drawing.Size(60, 50)
        Me.PicAlt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicAlt.TabIndex = 1
        Me.PicAlt.TabStop = False
        '
        'PicShift
        '
        Me.PicShift.Image = CType(resources.GetObject("PicShift.Image"), System.Drawing.Image)
        Me.PicShift.Location = New System.Drawing.Point(3, 146)
        Me.PicShift.Name = "PicShift"
        Me.PicShift.Size = New System.Drawing.Size(60, 50)
        Me.PicShift.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicShift.TabIndex = 2
        Me.PicShift.TabStop = False
        '
        'PicMMB
        '
        Me.PicMMB.Image = CType(resources.GetObject("PicMMB.Image"), System.Drawing.Image)
        Me.PicMMB.Location = New System.Drawing.Point(3, 211)
        Me.PicMMB.Name = "PicMMB"
        Me.PicMMB.Size = New System.Drawing.Size(60, 109)
        Me.PicMMB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicMMB.TabIndex = 3
        Me.PicMMB.TabStop = False
        '
        'frmHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 322)
        Me.Controls.Add(Me.PicMMB)
        Me.Controls.Add(Me.PicShift)
        Me.Controls.Add(Me.PicAlt)
        Me.Controls.Add(Me.lblHelpText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Help"
        CType(Me.PicAlt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicShift, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicMMB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHelpText As System.Windows.Forms.Label
    Friend WithEvents PicAlt As System.Windows.Forms.PictureBox
    Friend WithEvents PicShift As System.Windows.Forms.PictureBox
    Friend WithEvents PicMMB As System.Windows.Forms.PictureBox
End Class
