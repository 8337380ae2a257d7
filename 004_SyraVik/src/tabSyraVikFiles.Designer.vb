Partial Class tabSyraVikFiles
    Inherits System.Windows.Forms.TabPage

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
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
        Me.lvFiles = New System.Windows.Forms.ListView()
        Me.lvchNum = New System.Windows.Forms.ColumnHeader()
        Me.lvchFile = New System.Windows.Forms.ColumnHeader()
        Me.lvchSize = New System.Windows.Forms.ColumnHeader()
        Me.cbDrives = New System.Windows.Forms.ComboBox()
        Me.cbFiles = New System.Windows.Forms.ComboBox()
        Me.labDisks = New System.Windows.Forms.Label()
        Me.p = New System.Windows.Forms.Panel()
        Me.gbFiles = New System.Windows.Forms.GroupBox()
        Me.labInfo = New System.Windows.Forms.Label()
        Me.labFooter = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout
        '
        'lvFiles
        '
        Me.lvFiles.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvchNum, Me.lvchFile, Me.lvchSize})
        Me.lvFiles.Font = New System.Drawing.Font("Consolas", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204,Byte))
        Me.lvFiles.FullRowSelect = true
        Me.lvFiles.GridLines = true
        Me.lvFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFiles.HoverSelection = true
        Me.lvFiles.Location = New System.Drawing.Point(0, 0)
        Me.lvFiles.MultiSelect = false
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.ShowGroups = false
        Me.lvFiles.ShowItemToolTips = true
        Me.lvFiles.Size = New System.Drawing.Size(121, 97)
        Me.lvFiles.TabIndex = 0
        Me.lvFiles.UseCompatibleStateImageBehavior = false
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'lvchNum
        '
        Me.lvchNum.Text = "#"
        '
        'lvchFile
        '
        Me.lvchFile.Text = "File(s)"
        '
        'lvchSize
        '
        Me.lvchSize.Text = "Size"
        Me.lvchSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbDrives
        '
        Me.cbDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDrives.Font = New System.Drawing.Font("Consolas", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204,Byte))
        Me.cbDrives.FormattingEnabled = true
        Me.cbDrives.Location = New System.Drawing.Point(0, 0)
        Me.cbDrives.Name = "cbDrives"
        Me.cbDrives.Size = New System.Drawing.Size(121, 22)
        Me.cbDrives.TabIndex = 0
        '
        'cbFiles
        '
        Me.cbFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFiles.Font = New System.Drawing.Font("Consolas", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204,Byte))
        Me.cbFiles.FormattingEnabled = true
        Me.cbFiles.Location = New System.Drawing.Point(0, 0)
        Me.cbFiles.Name = "cbTypeFiles"
        Me.cbFiles.Size = New System.Drawing.Size(121, 22)
        Me.cbFiles.TabIndex = 0
        '
        'labDisks
        '
        Me.labDisks.AutoSize = true
        Me.labDisks.Location = New System.Drawing.Point(0, 0)
        Me.labDisks.Name = "labDisks"
        Me.labDisks.Size = New System.Drawing.Size(100, 23)
        Me.labDisks.TabIndex = 0
        Me.labDisks.Text = "Disk(s):"
        '
        'p
        '
        Me.p.AutoScroll = true
        Me.p.AutoSize = true
        Me.p.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.p.BackColor = System.Drawing.SystemColors.ControlLight
        Me.p.Dock = System.Windows.Forms.DockStyle.Fill
        Me.p.Location = New System.Drawing.Point(0, 0)
        Me.p.Margin = New System.Windows.Forms.Padding(0)
        Me.p.Name = "p"
        Me.p.Size = New System.Drawing.Size(200, 100)
        Me.p.TabIndex = 0
        '
        'gbFiles
        '
        Me.gbFiles.Location = New System.Drawing.Point(0, 0)
        Me.gbFiles.Name = "gbFiles"
        Me.gbFiles.Size = New System.Drawing.Size(200, 100)
        Me.gbFiles.TabIndex = 0
        Me.gbFiles.TabStop = false
        Me.gbFiles.Text = "..."
        '
        'labInfo
        '
        Me.labInfo.AutoSize = true
        Me.labInfo.Location = New System.Drawing.Point(0, 0)
        Me.labInfo.Name = "labInfo"
        Me.labInfo.Size = New System.Drawing.Size(100, 23)
        Me.labInfo.TabIndex = 0
        '
        'labFooter
        '
        Me.labFooter.AutoSize = true
        Me.labFooter.Location = New System.Drawing.Point(0, 0)
        Me.labFooter.Name = "labFooter"
        Me.labFooter.Size = New System.Drawing.Size(100, 23)
        Me.labFooter.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents lvFiles As System.Windows.Forms.ListView
    Friend WithEvents cbDrives As System.Windows.Forms.ComboBox
    Friend WithEvents cbFiles As System.Windows.Forms.ComboBox
    Friend WithEvents labDisks As System.Windows.Forms.Label
    Friend WithEvents p As System.Windows.Forms.Panel
    Friend WithEvents gbFiles As System.Windows.Forms.GroupBox
    Friend WithEvents lvchFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvchSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvchNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents labInfo As System.Windows.Forms.Label
    Friend WithEvents labFooter As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
