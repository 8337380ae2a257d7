<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdater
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdater))
        Me.txtboxChangeLog = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblChangelog = New System.Windows.Forms.Label()
        Me.linklblGoToSite = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'txtboxChangeLog
        '
        Me.txtboxChangeLog.HideSelection = False
        Me.txtboxChangeLog.Location = New System.Drawing.Point(12, 25)
        Me.txtboxChangeLog.Multiline = True
        Me.txtboxChangeLog.Name = "txtboxChangeLog"
        Me.txtboxChangeLog.ReadOnly = True
        Me.txtboxChangeLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtboxChangeLog.Size = New System.Drawing.Size(321, 210)
        Me.txtboxChangeLog.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(358, 36)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 37)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse and Download"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(358, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblChangelog
        '
        Me.lblChangelog.AutoSize = True
        Me.lblChangelog.Location = New System.Drawing.Point(12, 9)
        Me.lblChangelog.Name = "lblChangelog"
        Me.lblChangelog.Size = New System.Drawing.Size(61, 13)
        Me.lblChangelog.TabIndex = 3
        Me.lblChangelog.Text = "Changelog:"
        '
        'linklblGoToSite
        '
        Me.linklblGoToSite.AutoSize = True
        Me.linklblGoToSite.Location = New System.Drawing.Point(361, 86)
        Me.linklblGoToSite.Name = "linklblGoToSite"
        Me.linklblGoToSite.Size = New System.Drawing.Size(72, 13)
        Me.linklblGoToSite.TabIndex = 4
        Me.linklblGoToSite.TabStop = True
        Me.linklblGoToSite.Text = "Go to website"
        '
        'frmUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 244)
        Me.Controls.Add(Me.linklblGoToSite)
        Me.Controls.Add(Me.lblChangelog)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtboxChangeLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdater"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Updater"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtboxChangeLog As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblChangelog As System.Windows.Forms.Label
    Friend WithEvents linklblGoToSite As System.Windows.Forms.LinkLabel
End Class
