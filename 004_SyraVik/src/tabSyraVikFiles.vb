' Shows the drives, file types and file listing reported by a clsSyraVikFiles client as a Files
' tab, and lets the user start uploads, downloads, deletes and a firmware command from a
' right-click menu. InitializeComponentAdd lays out the controls, hooks the host form's closing
' and asks the client for its drive list. The client answers through the events wired by
' AddEvents, and each handler moves onto the GUI thread with Invoke before it rebuilds the drive
' combo, file list, progress bar or status text. Choosing a drive fills the type combo from that
' drive's extn string, and choosing a type sets dirMask and dirMode, which later decide the
' context menu and the file dialog filters. Status and progress output is written only while this
' tab is the selected one.
Imports System.Threading
Imports System.WeakReference

Imports System.Linq
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Xml.Serialization

Partial Public Class tabSyraVikFiles : Inherits TabPage

#Region "Variables"

    Private listenerThreadFILE As System.Threading.Thread
    ''' <summary>
    ''' Source of drive, directory and transfer data; it is created in InitializeComponentAdd and
    ''' replaced by whichever client AddEvents is given.
    ''' </summary>
    Private client As clsSyraVikFiles
    Private frm As Form

    ''' <summary>
    ''' File dialog filter for the selected type, taken from the part of the type entry before its
    ''' "/", and reset to this value when the type text is empty.
    ''' </summary>
    Private dirMask As String = "*.---"
    ''' <summary>
    ''' Two-character rights code taken from the last two characters of the type entry: a leading W
    ''' offers Add file, a trailing D or the value WR offers Delete, and any R offers Save.
    ''' </summary>
    Private dirMode As String = "--"

    ' dispose check to make sure you dont get a cross thread exception (gui thread) while disposing
    Private isDisposing As Boolean = False

#End Region

#Region "Form creator/closer"

    Friend Sub InitializeComponentAdd(location As System.Drawing.Point, size As System.Drawing.Size, _parent As Object, _can As Byte, _nnd As Byte)
        frm = CType(_parent, Form)

        Me.SuspendLayout()
        Me.Text = "Files"
        Me.UseVisualStyleBackColor = False

        Me.Name = "TAB_Files"

        Dim labTextLocationLeft As Integer = 0
        Dim labTextLocationTop As Integer = 0

        Dim Indent As Integer = border

        Me.Controls.Add(Me.gbFiles)
        Me.gbFiles.Location = location
        Me.gbFiles.Size = size
        Me.gbFiles.Text = "..."
        Me.gbFiles.Controls.Add(Me.p)

        With Me.p
            .Top -= 5
            .BackColor = Me.gbFiles.BackColor

            .Controls.Add(Me.labDisks)
            Me.labDisks.Location = New Point(labTextLocationLeft, labTextLocationTop + Indent)
            Me.labDisks.Width = 18 + 3

            .Controls.Add(Me.cbDrives)
            Me.cbDrives.Location = New Point(labTextLocationLeft + Me.labDisks.Width + Indent, labTextLocationTop)
            Me.cbDrives.Width = 30 + 15
            Me.cbDrives.Enabled = False

            .Controls.Add(Me.cbFiles)
            Me.cbFiles.Location = New Point(Me.cbDrives.Left + Me.cbDrives.Width + Indent, labTextLocationTop)
            Me.cbFiles.Width = 60
            Me.cbFiles.Enabled = False

            .Controls.Add(Me.labInfo)
            Me.labInfo.Location = New Point(Me.cbFiles.Left + Me.cbFiles.Width + Indent, Me.labDisks.Top)
            Me.labInfo.Width = Me.p.Width - Me.labInfo.Left - Indent
            Me.labInfo.BorderStyle = BorderStyle.None

            .Controls.Add(Me.lvFiles)
            Me.lvFiles.Location = New Point(Indent + Me.labDisks.Left, Me.cbDrives.Top + Me.cbDrives.Height + Indent)
            Me.lvFiles.Size = New Size(Me.p.Width - 2 * Indent, Me.p.Height - Me.cbDrives.Height - 3 * Indent)

            Me.lvFiles.Items.Add("")

            Me.lvFiles.Columns(0).Width = 40
            Me.lvFiles.Columns(1).Width = 180
            Me.lvFiles.Columns(2).Width = (Me.lvFiles.Width - Me.lvFiles.Columns(0).Width - Me.lvFiles.Columns(1).Width - SystemInformation.VerticalScrollBarWidth - 2 * SystemInformation.Border3DSize.Height)
            Me.lvFiles.Scrollable = True
            Me.lvFiles.Items.Clear()
            Me.lvFiles.Enabled = False
            Me.cmFiles = New ContextMenu()
            Me.lvFiles.ContextMenu = Me.cmFiles
        End With

        Me.ResumeLayout(false)

        AddHandler frm.FormClosing, AddressOf Me.evClosing

        Me.client = New clsSyraVikFiles(Me, _can, _nnd)
        Me.client.StartDriveList(0)
    End Sub

    Private Sub tabSyraVikFiles_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        isDisposing = True
    End Sub

    ''' <summary>
    ''' Double-clicking the drives label returns every control to its empty state and asks the
    ''' client for a fresh drive list, which comes back through evFS_DriveUpdate and refills
    ''' cbDrives.
    ''' </summary>
    Private Sub labDisks_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labDisks.MouseDoubleClick

        ' The panel is disabled while the controls are cleared, so the user cannot pick anything
        ' halfway through the reset.
        Me.p.Enabled = False
        Me.p.SuspendLayout()
        Me.cbDrives.Enabled = False
        Me.cbFiles.Enabled = False
        Me.cbFiles.Items.Clear()
        Me.lvFiles.Enabled = False
        Me.lvFiles.Items.Clear()
        Me.lvFiles.Columns(1).Text = "File(s)"
        Me.labInfo.Text = ""
        ToolStripStatusLabel_Text("")
        Me.cmFiles.MenuItems.Clear()
        Me.p.ResumeLayout(False)
        Me.p.Enabled = True
        Me.client.StartDriveList(0)
    End Sub

    ''' <summary>
    ''' Fills the type combo and info label for the chosen drive after dropping the types, files and
    ''' menu left from the previous drive.
    ''' </summary>
    Private Sub cbDisks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDrives.SelectedIndexChanged
        Dim id_drive As Integer

        Me.p.SuspendLayout()
        Me.cbFiles.Enabled = False
        Me.cbFiles.Items.Clear()
        Me.lvFiles.Enabled = False
        Me.lvFiles.Items.Clear()
        Me.lvFiles.Columns(1).Text = "File(s)"
        ToolStripStatusLabel_Text("...")
        Me.cmFiles.MenuItems.Clear()
        id_drive = DirectCast(sender, System.Windows.Forms.ComboBox).SelectedIndex

        ' An index of -1 means the selection was cleared, for example by Items.Clear in
        ' tabSyraVikFiles_Update, and then nothing is filled.
        If id_drive <> -1 Then
            ' client.drives is the highest drive index, not a count, which is why
            ' tabSyraVikFiles_Update loops 0 To drives.
            If id_drive <= Me.client.drives Then

                'typy
                Dim EXTN() As String = Split(Me.client.Item(id_drive).extn, ";")
                ' The full entries are kept in Tag so cbFiles_SelectedIndexChanged can read the
                ' mask and mode by index, while the combo shows only the first five characters of
                ' each.
                Me.cbFiles.Tag = EXTN

                If EXTN Is Nothing = False Then
                    Dim t As Integer

                    For t = 0 To UBound(EXTN)
                        Dim f As String = Microsoft.VisualBasic.Left(EXTN(t), 5)
                        Me.cbFiles.Items.Add(f)
                    Next

                    Me.cbFiles.Enabled = True
                End If

                Dim tmp As UInt32
                Dim tmpKb As Double
                Dim strSize As String = ""
                Dim strFree As String = ""
                Dim strFiles As String = ""

                tmp = Me.client.Item(id_drive).size
                ' UInt32.MaxValue is treated as an unknown size, and the size text is then left
                ' out.
                If tmp <> UInt32.MaxValue Then
                    ' Rounds to hundredths of a kilobyte: 1500 bytes gives 146.48, which CUInt
                    ' rounds to 146, shown as 1.46Kb; 2048 bytes gives 200, shown as 2Kb.
                    tmp = CUInt(tmp * 100 / 1024)
                    tmpKb = tmp
                    tmpKb = tmpKb / 100
                    strSize = " size=" & tmpKb.ToString & "Kb"
                End If

                tmp = Me.client.Item(id_drive).free
                If tmp <> UInt32.MaxValue Then
                    tmp = CUInt(tmp * 100 / 1024)
                    tmpKb = tmp
                    tmpKb = tmpKb / 100
                    strFree = " free=" & tmpKb.ToString & "Kb"
                End If

                tmp = Me.client.Item(id_drive).files
                ' A file count equal to UInt16.MaxValue leaves the count text out.
                If tmp <> UInt16.MaxValue Then
                    strFiles = " ... " & tmp.ToString & " files"
                End If

                ' For version 3, size 2048, free 1024 and 5 files the label reads "v.3 size=2Kb
                ' free=1Kb ... 5 files".
                Me.labInfo.Text = "v." & Me.client.Item(id_drive).version.ToString & strSize & strFree & strFiles
            End If
        End If

        Me.p.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Sets dirMask and dirMode from the chosen type and asks the client for the directory of that
    ''' drive and type.
    ''' </summary>
    Private Sub cbFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFiles.SelectedIndexChanged
        Dim cbX As System.Windows.Forms.ComboBox
        cbX = DirectCast(sender, System.Windows.Forms.ComboBox)

        Dim id_type As Integer
        id_type = cbX.SelectedIndex

        If id_type <> -1 Then
            'List of files
            Dim setExtn As String
            ' setExtn joins the drive text, the later field plus ":\", with the five-character
            ' type shown in the combo.
            setExtn = Me.cbDrives.SelectedItem & cbX.SelectedItem

            Me.lvFiles.Enabled = False
            ' cbX is reused here to read the drive combo.
            cbX = Me.cbDrives
            Dim id_drive As Integer
            id_drive = cbX.SelectedIndex

            If id_drive <> -1 Then
                ' An empty type text resets mask and mode to values with no W, D or R, so the
                ' context menu offers no file actions, and no directory request is sent.
                If Me.cbFiles.Text = "" Then
                    Me.dirMask = "*.---"
                    Me.dirMode = "--"
                Else
                    ' The Tag index matches the combo index because both were filled from the same
                    ' Split in cbDisks_SelectedIndexChanged.
                    Dim t As String = (CType(Me.cbFiles.Tag, String()))(Me.cbFiles.SelectedIndex)
                    ' For an entry such as "*.abc/WR" the mask becomes "*.abc" and the mode "WR".
                    Me.dirMask = Microsoft.VisualBasic.Left(t, InStr(t, "/") - 1)
                    Me.dirMode = Microsoft.VisualBasic.Right(t, 2)
                    ' The listing arrives later through eventFS_DriveDir and is drawn by
                    ' tabSyraVikFiles_Dir.
                    Me.client.StartDriveDir(CByte(id_drive), id_type, setExtn)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Public subs get/set (Form, toolstrip)"

    ''' <summary>
    ''' These setters hand in the host's progress bar, tab control and status label;
    ''' ToolStripStatusLabel_Text, ProgressBar_Value and ProgressBar_Hide use them directly, so they
    ''' must be set before the client raises events.
    ''' </summary>
    Public Sub SetProgressBar(ByVal pb As ToolStripProgressBar)
        Me.ProgressBarParent = pb
    End Sub

    Public Sub SetTabControl(ByVal tc As TabControl)
        Me.TabControlParent = tc
    End Sub

    Public Sub SetToolStripStatusLabel(ByVal tssl As ToolStripStatusLabel)
        Me.ToolStripStatusLabel = tssl
    End Sub

#End Region

#Region "Private subs get/set (Form, toolstrip)"

    Private WithEvents ProgressBarParent As ToolStripProgressBar
    Private WithEvents TabControlParent As TabControl
    Private WithEvents ToolStripStatusLabel As ToolStripStatusLabel

#End Region

#Region "Add/Rem events from form"

    ''' <summary>
    ''' Subscribes this tab to the client's four events and makes that client the one the tab reads;
    ''' eventFS_DriveResult is routed to evFS_DriveError.
    ''' </summary>
    Public Sub AddEvents(ByVal _client As clsSyraVikFiles)
        ' set form del events
        AddHandler _client.eventFS_DriveUpdate, AddressOf evFS_DriveUpdate
        AddHandler _client.eventFS_DriveDir, AddressOf evFS_DriveDir
        AddHandler _client.eventFS_DriveBlock, AddressOf evFS_DriveBlock
        AddHandler _client.eventFS_DriveResult, AddressOf evFS_DriveError
        Me.client = _client
    End Sub

    ''' <summary>
    ''' Detaches the same four handlers but leaves Me.client pointing at the given client.
    ''' </summary>
    Public Sub RemoveEvents(ByVal _client As clsSyraVikFiles)
        ' set form del events
        RemoveHandler _client.eventFS_DriveUpdate, AddressOf evFS_DriveUpdate
        RemoveHandler _client.eventFS_DriveDir, AddressOf evFS_DriveDir
        RemoveHandler _client.eventFS_DriveBlock, AddressOf evFS_DriveBlock
        RemoveHandler _client.eventFS_DriveResult, AddressOf evFS_DriveError
    End Sub

    ''' <summary>
    ''' Runs when the host form starts closing: it unhooks itself, lets the client stop through
    ''' evDispose and then disposes the tab.
    ''' </summary>
    Private Sub evClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' stop the can reading thread from writing to a disposed form
        RemoveHandler frm.FormClosing, AddressOf evClosing
        ' The client is stopped before the tab is disposed, so the controls it reports to still
        ' exist while it winds down.
        Me.client.evDispose()
        MyBase.Dispose()
    End Sub

#End Region

#Region "Form updates..."

    ''' <summary>
    ''' Delegate shapes used to re-call each handler through Invoke; evFS_DriveBlock reuses the
    ''' DriveUpdate shape because both take a single Integer.
    ''' </summary>
    Public Delegate Sub DELEGATE_evFS_DriveUpdate(ByVal id_drive As Integer)
    Public Delegate Sub DELEGATE_evFS_DriveDir(ByVal id_drive As Integer, ByVal id_type As Integer)
    Public Delegate Sub DELEGATE_evFS_DriveError(ByVal _error As modSyraVikFiles.CFS_ERROR)
    Public Delegate Sub DELEGATE_evFS_DriveBlock(ByVal id_drive As Integer)

#End Region

#Region "Create/remove disk(s)"

    ''' <summary>
    ''' Rebuilds the drive combo from the client's drive table and clears the types, files, info,
    ''' status and menu below it.
    ''' </summary>
    Private Sub tabSyraVikFiles_Update(Optional ByVal id_drive As Integer = 0)
        'create disks list, rootctirectory
        Me.p.Enabled = False
        Me.p.SuspendLayout()
        'lista plików
        Me.lvFiles.Items.Clear()
        Me.lvFiles.Columns(1).Text = "File(s)"

        'typy
        Me.cbFiles.Items.Clear()

        'nośnika
        Me.cbDrives.Items.Clear()
        Me.labInfo.Text = ""
        ToolStripStatusLabel_Text("")
        Me.cmFiles.MenuItems.Clear()

        ' A negative drives value leaves the combo empty and disabled; drives = 1 adds two
        ' entries, for indexes 0 and 1.
        If Me.client.drives >= 0 Then
            For i As Integer = 0 To Me.client.drives
                ' The first two characters of this text are later used as the name prefix in file
                ' operations.
                Dim t As String = "" & Me.client.Item(i).later & ":\"
                Me.cbDrives.Items.Add(t)
            Next

            Me.cbDrives.Enabled = True
        End If

        Me.p.ResumeLayout(False)
        Me.p.Enabled = True
    End Sub

    Private Sub tabSyraVikFiles_Dir(ByVal id_drive As Integer, ByVal id_type As Integer)
        ' A reply for a drive or type that is no longer selected is dropped, so a late answer
        ' cannot replace the listing of the current choice.
        If Not (Me.cbDrives.SelectedIndex = id_drive AndAlso Me.cbFiles.SelectedIndex = id_type) Then
            Exit Sub
        End If

        Try

            Dim totalSize As Integer = 0

            Me.cmFiles.MenuItems.Clear()
            Me.lvFiles.SuspendLayout()
            Me.lvFiles.Items.Clear()

            If Me.client.EXTN.files = 0 Then
                ToolStripStatusLabel_Text("Empty")
            Else
                For i As Integer = 0 To Me.client.EXTN.files - 1
                    ' The id is shown right-aligned with a trailing dot in four characters: 7
                    ' becomes "  7." and 123 becomes "123.".
                    Me.lvFiles.Items.Add(Microsoft.VisualBasic.Right("  " & Me.client.DIR(i).id & ".", 4))
                    Me.lvFiles.Items((i)).SubItems.Add(Me.client.DIR(i).name & "")
                    Me.lvFiles.Items((i)).SubItems.Add(Me.client.DIR(i).size & "")
                    totalSize += Me.client.DIR(i).size
                Next

                ToolStripStatusLabel_Text(Me.client.EXTN.files & " file(s) ... " & totalSize & "bytes")
            End If

            ' The header shows the mode, for example "File(s) ... (WR)".
            Me.lvFiles.Columns(1).Text = "File(s) ... (" & Me.dirMode & ")"
            Me.lvFiles.ResumeLayout(False)
            Me.lvFiles.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Client events can come from another thread; each handler re-calls itself on the GUI thread
    ''' through Invoke, which blocks the caller until the UI work ends.
    ''' </summary>
    Private Sub evFS_DriveUpdate(ByVal id_drive As Integer)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_DriveUpdate(AddressOf evFS_DriveUpdate)
            Me.Invoke(d, New Object() {id_drive})
        Else
            tabSyraVikFiles_Update(id_drive)
        End If
    End Sub

    Private Sub evFS_DriveDir(ByVal id_drive As Integer, ByVal id_type As Integer)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_DriveDir(AddressOf evFS_DriveDir)
            Me.Invoke(d, New Object() {id_drive, id_type})
        Else
            tabSyraVikFiles_Dir(id_drive, id_type)
        End If
    End Sub

    ''' <summary>
    ''' Ends an operation: a non-OK result is shown with the client's FAZA value, and in every case,
    ''' OK included, the bar is hidden and the panel enabled again.
    ''' </summary>
    Private Sub evFS_DriveError(ByVal _error As modSyraVikFiles.CFS_ERROR)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_DriveError(AddressOf evFS_DriveError)
            Me.Invoke(d, New Object() {_error})
        Else
            If _error <> modSyraVikFiles.CFS_ERROR.OK Then ToolStripStatusLabel_Text(_error.ToString & " (FAZA_" & Me.client.FAZA.ToString & ")")
            Me.ProgressBarParent.Visible = False
            Me.p.Enabled = True
        End If
    End Sub

    Private Sub evFS_DriveBlock(ByVal id_drive As Integer)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_DriveUpdate(AddressOf evFS_DriveBlock)
            Me.Invoke(d, New Object() {id_drive})
        Else
            ' Progress is drawn only for the selected drive; a block for another drive hides the
            ' bar instead.
            If id_drive = Me.cbDrives.SelectedIndex Then
                ProgressBar_Value(Me.client.FILE.offset)
            Else
                Me.ProgressBarParent.Visible = False
            End If
        End If
    End Sub

#End Region

#Region "Updates context menus"

#Region "Windows | Firmware"

    ''' <summary>
    ''' Sends a CAN message whose first two bytes are the client's NND and the character F,
    ''' addressed to the identifier built by modCAN.set_ID.
    ''' </summary>
    Private Sub FirmWareUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Static keeps the eight-byte buffer between calls; only its first two bytes are written
        ' here.
        Static data(7) As Byte
        Dim canId As Integer

        canId = modCAN.set_ID(4186112, modCAN._ME, 255)
        data(0) = Me.client.NND
        data(1) = CByte(AscW("F"))

        hwCAN.SendCanMsg(Me.client.CAN, canId, 128, 2, data)
    End Sub

#End Region

#Region "Windows | Add file"

    ''' <summary>
    ''' Offered only when the mode starts with W; picks a local file and asks the client to write it
    ''' to the selected drive.
    ''' </summary>
    Private Sub chlbFiles_AddFile(ByVal sender As Object, ByVal e As System.EventArgs)
        'try upload
        Me.OpenFileDialog1.Filter = "(" & dirMask & ")|" & dirMask
        Me.OpenFileDialog1.FilterIndex = 2
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.FileName = ""

        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Len(Me.OpenFileDialog1.FileName) > 0 Then
                Dim tmp As New modSyraVikFiles.CFS_FILE
                tmp.drive = CByte(Me.cbDrives.SelectedIndex)
                tmp.mode = "w"

                Dim filname() As String = Split(Me.OpenFileDialog1.FileName, "\")
                ' For drive text "A:\" and local file "ABCDEFGH.XYZ" the device name becomes
                ' "A:ABCDEFGH.XYZ".
                tmp.name = Mid(CStr(Me.cbDrives.SelectedItem), 1, 2) & filname(filname.Length - 1)
                tmp.path = Me.OpenFileDialog1.FileName
                tmp.size = CUInt(My.Computer.FileSystem.GetFileInfo(Me.OpenFileDialog1.FileName).Length)

                ' Only files larger than 16 bytes whose device name is exactly 14 characters, so a
                ' 12-character local name, are sent; any other file gets the Bad file message.
                If tmp.size > 16 AndAlso Len(tmp.name) = 14 Then
                    ' The panel stays disabled until evFS_DriveError enables it again when the
                    ' client reports a result.
                    Me.p.Enabled = False

                    Me.client.StartFileWrite(tmp)
                Else
                    MsgBox("Bad file", MsgBoxStyle.OkOnly)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Windows | Delete"

    ''' <summary>
    ''' Builds the device name from the selected row the same way as the upload and asks the client
    ''' to delete it; the menu adds Delete only while a row is selected.
    ''' </summary>
    Private Sub chlbFiles_DeleteFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmp As New modSyraVikFiles.CFS_FILE
        tmp.drive = CByte(Me.cbDrives.SelectedIndex)
        tmp.name = Mid(CStr(Me.cbDrives.SelectedItem), 1, 2) & Me.lvFiles.SelectedItems(0).SubItems(1).Text
        tmp.mode = "d"
        Me.client.StartFileDelete(tmp)
    End Sub

#End Region

#Region "Windows | Save on disk"

    Private Sub chlbFiles_SaveFile(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.dirMask = "" Then
            Exit Sub
        End If

        ' A selected row in an enabled list is required, because the name and size are read from
        ' it.
        If Me.lvFiles.SelectedItems.Count = 0 OrElse Me.lvFiles.Enabled = False Then
            Exit Sub
        End If

        Me.SaveFileDialog1.FileName = Me.lvFiles.SelectedItems(0).SubItems(1).Text
        Me.SaveFileDialog1.Filter = "(" & dirMask & ")|" & dirMask
        Me.SaveFileDialog1.FilterIndex = 2
        Me.SaveFileDialog1.RestoreDirectory = True

        If Me.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim ok As Boolean = Me.SaveFileDialog1.CheckFileExists

            ' The panel stays disabled until the client's result reaches evFS_DriveError.
            Me.p.Enabled = False

            Dim tmp As New modSyraVikFiles.CFS_FILE
            tmp.drive = CByte(Me.cbDrives.SelectedIndex)
            tmp.mode = "r"
            tmp.name = Mid(CStr(Me.cbDrives.SelectedItem), 1, 2) & Me.lvFiles.SelectedItems(0).SubItems(1).Text
            ' The expected size is the third column, filled by tabSyraVikFiles_Dir.
            tmp.size = CInt(Me.lvFiles.SelectedItems(0).SubItems(2).Text)
            tmp.path = Me.SaveFileDialog1.FileName

            Me.client.StartFileRead(tmp)
        End If
    End Sub

#End Region

#Region "ContextMenu"

    ''' <summary>
    ''' cmFiles.Tag holds the row index the menu was built for, or -1 for the empty-area menu, and
    ''' the menu is cleared once the selection no longer matches it.
    ''' </summary>
    Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.SelectedIndexChanged
        If Me.lvFiles.SelectedItems.Count = 0 Then
            If Me.cmFiles.Tag <> -1 Then Me.cmFiles.MenuItems.Clear()
            ToolStripStatusLabel_Text("")
        Else
            ToolStripStatusLabel_Text(Me.lvFiles.SelectedItems(0).SubItems(1).Text & " ... " & Me.lvFiles.SelectedItems(0).ToolTipText)
            If Me.cmFiles.Tag <> Me.lvFiles.SelectedItems(0).Index Then Me.cmFiles.MenuItems.Clear()
        End If
    End Sub

    Private cmFiles As ContextMenu
    ''' <summary>
    ''' Rebuilds the context menu on each right button press from the current selection and dirMode.
    ''' </summary>
    Private Sub lvFiles_MouseDown(sender As Object, e As MouseEventArgs) Handles lvFiles.MouseDown
        Dim screenPoint As Point = New Point(e.X, e.Y)

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
            Case Windows.Forms.MouseButtons.Right
                'clear menu and set item selected
                Me.cmFiles.MenuItems.Clear()
                ' With no row selected, Add file and FirmWare Update appear only when the mode
                ' starts with W; mode "WR" shows both.
                If Me.lvFiles.SelectedItems.Count = 0 Then
                    If Microsoft.VisualBasic.Left(Me.dirMode, 1) = "W" Then
                        Me.cmFiles.MenuItems.Add("Add file ...", AddressOf chlbFiles_AddFile)
                        Me.cmFiles.MenuItems.Add("FirmWare Update ...", AddressOf FirmWareUpdate)
                    End If
                    Me.cmFiles.Tag = -1

                Else
                    ' With a row selected, Delete appears when the mode ends in D or equals WR,
                    ' and Save when it contains R, so "WR" shows both entries.
                    If (Microsoft.VisualBasic.Right(Me.dirMode, 1) = "D" Or Me.dirMode = "WR") Then Me.cmFiles.MenuItems.Add("Delete file", AddressOf chlbFiles_DeleteFile)
                    If InStr(Me.dirMode, "R") <> 0 Then Me.cmFiles.MenuItems.Add("Save file ...", AddressOf chlbFiles_SaveFile)
                    Me.cmFiles.Tag = Me.lvFiles.SelectedItems(0).Index
                End If
            Case Else
        End Select
    End Sub

#End Region

#End Region

#Region "ToolStrip progressbars"

    Public Delegate Sub DELEGATE_ToolStripStatusLabel_Text(ByVal _str As String)
    ''' <summary>
    ''' Writes the status only while this tab is selected, so its text never appears while another
    ''' tab is shown.
    ''' </summary>
    Private Sub ToolStripStatusLabel_Text(ByVal _str As String)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ToolStripStatusLabel_Text(AddressOf ToolStripStatusLabel_Text)
            Me.Invoke(d, New Object() {_str})
        Else
            If Me.TabControlParent.SelectedTab.Name = Me.Name Then
                Me.ToolStripStatusLabel.Text = _str
            End If
        End If
    End Sub

    Public Delegate Sub DELEGATE_ProgressBar_Value(ByVal val As Integer)
    ''' <summary>
    ''' Drives the shared progress bar from the transfer's byte offset and refreshes the byte count,
    ''' rate and elapsed time when the clock's seconds value changes.
    ''' </summary>
    Private Sub ProgressBar_Value(ByVal val As Integer)
        ' These static locals keep the start time, last seen second and rate for this tab between
        ' calls.
        Static ProgressBar_T As DateTime = Now
        Static ProgressBar_Sec As Integer = 0
        Static ProgressBar_Sec_T As Integer = 0

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ProgressBar_Value(AddressOf ProgressBar_Value)
            Me.Invoke(d, New Object() {val})
        Else
            ' Offset 0 starts a transfer: the timer restarts and the bar's range becomes 0 to the
            ' client's FILE.size.
            If val = 0 Then
                ProgressBar_T = Now
                ProgressBar_Sec_T = 0
                Me.ProgressBarParent.Value = 0
                Me.ProgressBarParent.Minimum = 0
                Me.ProgressBarParent.Maximum = CInt(Me.client.FILE.size)
                Me.ToolStripStatusLabel.Text = "..."
            End If

            If Me.TabControlParent.SelectedTab.Name = Me.Name Then
                ' An offset outside the range switches the bar to marquee style instead of setting
                ' Value, which would throw.
                If val <= Me.ProgressBarParent.Maximum AndAlso val >= Me.ProgressBarParent.Minimum Then
                    Me.ProgressBarParent.Style = ProgressBarStyle.Blocks
                    Me.ProgressBarParent.Value = val
                    Me.ProgressBarParent.Visible = True
                Else
                    Me.ProgressBarParent.Style = ProgressBarStyle.Marquee
                    Me.ProgressBarParent.Visible = True
                End If

                ' Comparing with the last seen Now.Second limits the text refresh to once per
                ' change of the seconds value.
                If ProgressBar_Sec <> Now.Second Then
                    ProgressBar_Sec = Now.Second

                    If val <> 0 Then
                        Dim t As TimeSpan = Now - ProgressBar_T
                        ' Rate is bytes over elapsed seconds: 51200 bytes after 2.5 seconds gives
                        ' 20480 b/s.
                        ProgressBar_Sec_T = CInt(val / t.TotalSeconds)

                        ' Below 1048576 the count is shown in bytes; from there on in Kb, so
                        ' 2097152 shows 2048 Kb.
                        If val < 1024 * 1024 Then
                            Me.ToolStripStatusLabel.Text = "" & val.ToString & " bytes   "
                        Else
                            Dim tmp As Double
                            tmp = val
                            tmp = tmp / 1024
                            Me.ToolStripStatusLabel.Text = "" & tmp.ToString & " Kb   "
                        End If
                        Me.ToolStripStatusLabel.Text &= ProgressBar_Sec_T.ToString & " b/s   "
                        ' Elapsed time is cut down to tenths, so 2.57 seconds shows as 2.5 sec.
                        Me.ToolStripStatusLabel.Text &= "" & Int(t.TotalSeconds * 10) / 10 & " sec"
                    End If
                End If
            End If
        End If
    End Sub

    Public Delegate Sub DELEGATE_ProgressBar_Hide(ByVal val As Integer)
    ''' <summary>
    ''' Hides the bar and sets it back to 0, but only while this tab is the selected one.
    ''' </summary>
    Private Sub ProgressBar_Hide(ByVal val As Integer)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ProgressBar_Hide(AddressOf ProgressBar_Hide)
            Me.Invoke(d, New Object() {val})
        Else
            If Me.TabControlParent.SelectedTab.Name = Me.Name Then
                Me.ProgressBarParent.Visible = False
                Me.ProgressBarParent.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears progress and status when focus leaves the tab; both calls skip their work unless this
    ''' tab is still selected.
    ''' </summary>
    Private Sub tabSyraVikFiles_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ProgressBar_Hide(0)
        ToolStripStatusLabel_Text("")
    End Sub


#End Region

End Class
