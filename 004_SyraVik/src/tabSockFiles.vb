Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Tab page that drives a clsFileSOCK client. It browses remote directories by mask and moves files
''' to and from the device in chunks of at most 512 bytes. It also shows and edits a 2048-byte
''' settings image (NV_RAM) across the LAN, GSM, connection, name, CAN and GPS controls.
''' </summary>
Public Class tabSockFiles
    Inherits TabPage

#Region " Events Owner"
    ''' <summary>
    ''' Used with Invoke so that handlers raised on the socket thread re-enter themselves on the UI
    ''' thread with the same arguments.
    ''' </summary>
    Public Delegate Sub DELEGATE_MeEnable(ByVal _mode As Boolean)
    Public Delegate Sub DELEGATE_evFile_AllMask(ByVal _str As String)
    Public Delegate Sub DELEGATE_evFile_Connect(ByVal _str As String)
    Public Delegate Sub DELEGATE_evFile_Disconnect(ByVal _str As String)
    Public Delegate Sub DELEGATE_evFile_MaskDir(ByRef _files As String())
    Public Delegate Sub DELEGATE_evFS_HV_RAM(ByRef _ram As Byte())
    Public Delegate Sub DELEGATE_evFS_AllInfo(ByVal _str As String())
    Public Delegate Sub DELEGATE_evFS_CAN_CRIS(ByRef _data As Byte())
#End Region

#Region " Events Delegates"
    Public Delegate Sub DELEGATE_chlbFiles_Clear()
    Public Delegate Sub DELEGATE_ProgressBar_Value(ByVal val As Integer)
    Public Delegate Sub DELEGATE_ProgressBar_Hide(ByVal val As Integer)
    Public Delegate Sub DELEGATE_ToolStripStatusLabel_Text(ByVal _str As String)
#End Region

    ''' <summary>
    ''' Created and started at the end of InitializeComponentAdd, after every control exists. Its
    ''' only job is to construct the client in DoListenFile.
    ''' </summary>
    Dim listenerThreadFILE As System.Threading.Thread
    Private client As clsFileSOCK
    Private Const delta As Integer = 3
    ''' <summary>
    ''' Set by the Disposed handler. evFS_Disconnect checks it so it does not Invoke onto, or touch,
    ''' controls that are being destroyed.
    ''' </summary>
    Private isDisposing As Boolean = False
    Private isDisconnecting As Boolean = False
    ''' <summary>
    ''' File mask of the directory chosen in cbFiles. It is the filter for both file dialogs and the
    ''' argument of client.DirMask when the listing is reloaded. Disconnect sets it to "", which
    ''' makes chlbFiles_SaveFile return early.
    ''' </summary>
    Private dirMask As String = "*.---"
    ''' <summary>
    ''' Two-character mode of the chosen directory. lvFiles_MouseDown builds the context menu from
    ''' it. The initial "--" offers no items.
    ''' </summary>
    Private dirMode As String = "--"
    Private Const TEXT_WAIT_FILE_SOCK_CONNECT As String = "wait ..."
    Dim BACK_COLOR_ACTIVE As Color = Color.FromName("ControlLightLight")
    Dim BACK_COLOR_DISABLE As Color = Color.FromName("Control")
    Dim BACK_COLOR_CHANGE As Color = Color.FromName("Pink")
    Dim BACK_COLOR_GRID As Color = Color.FromName("InactiveCaption")
    Private Const WIDTH_CTRL_FILES As Integer = 152
    Private mFont As Font
    Private Const PORT_NUM_FILE_SERVER As Integer = 10003
    Private fileName As String
    Private fileID As Integer
    ''' <summary>
    ''' Total byte count of the current transfer. It bounds the chunk loop in evFS_FileWrite, sizes
    ''' fileArr for downloads and becomes the progress bar Maximum.
    ''' </summary>
    Private fileLen As Integer
    ''' <summary>
    ''' Offset of the next byte to send. evFS_FileWrite advances it, and a BUSY reply from the
    ''' device can overwrite it.
    ''' </summary>
    Private fileOffset As Integer
    Private fileMode As OpenMode = OpenMode.Random
    ''' <summary>
    ''' Direction of the transfer as seen from the local file. Read means a local file is read and
    ''' uploaded. Write means a remote file is downloaded and written locally.
    ''' </summary>
    Private fileAccess As OpenAccess = OpenAccess.Default
    Private fileTimeStart As Double
    ''' <summary>
    ''' Transfer buffer. For uploads it holds the local file or the prepared firmware image. For
    ''' downloads evFS_FileRead fills it chunk by chunk.
    ''' </summary>
    Private fileArr As Byte()
    ''' <summary>
    ''' When True, evFS_FileOpen sends the firmware image built by ArrayFirmWarePrepare, and
    ''' evFS_FileClose calls client.FirmWareUpdate instead of saving a file.
    ''' </summary>
    Private bFWU As Boolean = False
    ''' <summary>
    ''' Local copy of the device settings. Each editor writes into it at fixed byte offsets,
    ''' NV_RAM_View redraws from it, and tsmiUpdate_Click sends its first 512 bytes back.
    ''' </summary>
    Private NV_RAM As Byte()
    Private bootInfo As modBoot.BOOT_INFO_STRUCT

#Region "Init"
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Friend Sub InitializeComponentAdd(ByVal location As Point, ByVal size As Size)

        Text = "Remote"
        UseVisualStyleBackColor = False

        SuspendLayout()

        '
        'TAB_Remote
        '
        Name = "TAB_Remote"

        gbFiles.ContextMenuStrip = ctsMain
        '
        ctsMain.Items("tsmiRefresh").Enabled = False
        ctsMain.Items("tsmiUpdate").Enabled = False
        Controls.Add(gbFiles)

        '
        '  FILE SOCKET 
        '
        gbFiles.Location = location
        gbFiles.Size = size
        size.Width -= SystemInformation.HorizontalScrollBarHeight
        size.Height += 100

        gbFiles.Text = TEXT_WAIT_FILE_SOCK_CONNECT

        gbFiles.Controls.Add(p)
        With p
            .Top -= 5
        End With
        p.BackColor = gbFiles.BackColor

        p.Controls.Add(tbName)
        tbName.AutoSize = True
        tbName.Location = New Point(3, 0)
        tbName.Width = 100
        tbName.Text = ""
        tbName.Enabled = False
        tbName.ReadOnly = True
        mFont = tbName.Font

        gbFiles.Controls.Add(btnConnect)
        btnConnect.Location = New Point(gbFiles.Width - btnConnect.Width, 0)
        btnConnect.Visible = False
        btnConnect.Text = "X"
        btnConnect.Visible = False

        '
        '
        '
        p.Controls.Add(dgvLAN)
        dgvLAN.RowTemplate.Height = 15
        dgvLAN.Height = 15 * 4 + 16 + 4
        dgvLAN.Width = size.Width - WIDTH_CTRL_FILES - 12
        dgvLAN.Top = 0
        dgvLAN.Left = 158
        dgvLAN.Columns(0).Width = 88
        dgvLAN.Columns(1).Width = dgvLAN.Width - dgvLAN.Columns(0).Width - 1
        dgvLAN.RowsDefaultCellStyle.BackColor = BACK_COLOR_DISABLE
        dgvLAN.Rows.Add()
        dgvLAN.Rows.Add()
        dgvLAN.Rows.Add()
        dgvLAN.Rows.Add()
        dgvLAN.Rows.Add()
        dgvLAN.GridColor = BACK_COLOR_GRID


        '
        '
        '
        p.Controls.Add(dgvGSM)
        dgvGSM.Size = New Size(dgvLAN.Width, 18 * 4 + SystemInformation.MenuHeight - 3)
        dgvGSM.Location = New Point(dgvLAN.Left, dgvLAN.Top + dgvLAN.Height)
        dgvGSM.Columns(0).Width = 18
        dgvGSM.Columns(1).Width = dgvLAN.Columns(0).Width - dgvGSM.Columns(0).Width
        dgvGSM.Columns(2).Width = dgvGSM.Width - dgvGSM.Columns(0).Width - dgvGSM.Columns(1).Width - 1
        dgvGSM.RowsDefaultCellStyle.BackColor = BACK_COLOR_DISABLE
        dgvGSM.Rows.Add()
        dgvGSM.Rows.Add()
        dgvGSM.Rows.Add()
        dgvGSM.Rows.Add()
        dgvGSM.GridColor = BACK_COLOR_GRID

        '
        ' COMBO BOX
        '
        p.Controls.Add(cbFiles)
        cbFiles.Location = New Point(tbName.Left + tbName.Width + 3, tbName.Top)
        cbFiles.Width = WIDTH_CTRL_FILES - tbName.Width - 3
        cbFiles.Enabled = False
        ' File LIST
        '
        p.Controls.Add(lvFiles)
        lvFiles.Location = New Point(tbName.Left, tbName.Top + tbName.Height + 3)
        lvFiles.Size = New Size(WIDTH_CTRL_FILES, dgvLAN.Height + dgvGSM.Height - (tbName.Top + tbName.Height) - 3)
        lvFiles.Items.Add("")
        lvFiles.Columns(0).Width = 0
        lvFiles.Columns(1).Width = 3 * 24 + 2 * 8
        lvFiles.Columns(2).Width = lvFiles.Width - lvFiles.Columns(1).Width - SystemInformation.VerticalScrollBarWidth - 4

        lvFiles.Items.Clear()
        lvFiles.Enabled = False


        '
        'Connect
        '
        p.Controls.Add(dgvConn)
        dgvConn.Size = New Size(size.Width - 3 * 3, 18 * 4 + SystemInformation.MenuHeight - 3)
        dgvConn.Location = New Point(tbName.Left, lvFiles.Top + lvFiles.Height + 3)
        dgvConn.GridColor = BACK_COLOR_GRID
        dgvConn.RowsDefaultCellStyle.BackColor = BACK_COLOR_DISABLE

        dgvConn.Columns(0).Width = 18
        dgvConn.Columns(1).Width = 3 * 24 + 8
        dgvConn.Columns(3).Width = 60
        dgvConn.Columns(4).Width = 40
        dgvConn.Columns(5).Width = 40
        dgvConn.Columns(2).Width = dgvConn.Width - dgvConn.Columns(0).Width - dgvConn.Columns(1).Width - dgvConn.Columns(3).Width - dgvConn.Columns(4).Width - dgvConn.Columns(5).Width - 1

        dgvConn.Rows.Add()
        dgvConn.Rows.Add()
        dgvConn.Rows.Add()
        dgvConn.Rows.Add()

        '
        'CAN Remote
        '
        p.Controls.Add(chbCAN)
        chbCAN.Left = 6
        chbCAN.Top = dgvConn.Top + dgvConn.Height + 3
        chbCAN.Size = New Size(18, 18)

        p.Controls.Add(tbCAN)
        tbCAN.Width = 24 * 5 + 2
        tbCAN.Left = WIDTH_CTRL_FILES - tbCAN.Width + 3
        tbCAN.Top = chbCAN.Top

        '
        'GPS
        '
        p.Controls.Add(tbGPS)
        tbGPS.Location = New Point(tbName.Left, tbCAN.Top + tbCAN.Height + 3)
        tbGPS.Width = dgvConn.Width
        tbGPS.BorderStyle = BorderStyle.None
        tbGPS.ReadOnly = True


        '
        ' NND List
        '
        p.Controls.Add(lvNNDs)
        lvNNDs.Location = New Point(tbName.Left, tbGPS.Top + tbGPS.Height + 3)
        lvNNDs.Size = New Size(dgvConn.Width, 150)
        lvNNDs.Items.Add("")
        lvNNDs.Columns(0).Width = 28
        lvNNDs.Columns(1).Width = 68
        lvNNDs.Columns(2).Width = 38
        lvNNDs.Columns(3).Width = 38
        lvNNDs.Columns(4).Width = 50
        lvNNDs.Columns(5).Width = 28
        lvNNDs.Columns(6).Width = 68



        lvNNDs.Items.Clear()
        lvNNDs.Enabled = True

        '
        ' Context MEnu
        '

        cmFiles = New ContextMenu
        cmNNDs = New ContextMenu

        lvFiles.ContextMenu = cmFiles
        lvNNDs.ContextMenu = cmNNDs

        ResumeLayout(False)

        NV_RAM_Hide()

        listenerThreadFILE = New System.Threading.Thread(AddressOf Me.DoListenFile)
        listenerThreadFILE.Name = "SyraVik Thread >>> SOCKET FILE SERVER"
        listenerThreadFILE.Start()
    End Sub

    ''' <summary>
    ''' Only raises the flag. evFS_Disconnect reads it to skip UI work during teardown.
    ''' </summary>
    Private Sub tabSockFiles_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        isDisposing = True
    End Sub

    ''' <summary>
    ''' Runs on listenerThreadFILE. It constructs the client bound to port 10003, passing this tab
    ''' as owner. If the constructor throws, the thread sleeps one second and returns, so nothing in
    ''' this method constructs the client again.
    ''' </summary>
    Private Sub DoListenFile()
        Try
            Try
                client = New clsFileSOCK(Me, PORT_NUM_FILE_SERVER)
            Catch ex As Exception
                System.Threading.Thread.Sleep(1000)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The progress bar, tab control and status label belong to the parent form and are shared with
    ''' other tabs. ProgressBar_Value, ProgressBar_Hide and ToolStripStatusLabel_Text dereference
    ''' them, so the three setters must be called before any socket event arrives.
    ''' </summary>
    Private WithEvents ProgressBarParent As ToolStripProgressBar
    Private WithEvents TabControlParent As TabControl
    Private WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    Public Sub SetProgressBar(ByVal pb As ToolStripProgressBar)
        ProgressBarParent = pb
    End Sub

    Public Sub SetTabControl(ByVal tc As TabControl)
        TabControlParent = tc
    End Sub

    Public Sub SetToolStripStatusLabel(ByVal tssl As System.Windows.Forms.ToolStripStatusLabel)
        ToolStripStatusLabel = tssl
    End Sub

    ' Adds the event and the event handler.
    Public Sub AddEvents(ByVal _client As clsFileSOCK)
        ' Every client event is routed to an evFS_ handler. Several of them arrive on the socket
        ' thread, which is why those handlers and the UI helpers they call check InvokeRequired.
        AddHandler _client.eventFileSOCK_Busy, AddressOf evFS_Busy
        AddHandler _client.eventFileSOCK_Error, AddressOf evFS_Error
        AddHandler _client.eventFileSOCK_Connect, AddressOf evFS_Connect
        AddHandler _client.eventFileSOCK_Disconnect, AddressOf evFS_Disconnect
        AddHandler _client.eventFileSOCK_AllInfo, AddressOf evFS_AllInfo
        AddHandler _client.eventFileSOCK_HV_RAM, AddressOf evFS_HV_RAM
        AddHandler _client.eventFileSOCK_AllMask, AddressOf evFS_AllMask
        AddHandler _client.eventFileSOCK_MaskDir, AddressOf evFS_MaskDir
        AddHandler _client.eventFileSOCK_FileOpen, AddressOf evFS_FileOpen
        AddHandler _client.eventFileSOCK_FileWrite, AddressOf evFS_FileWrite
        AddHandler _client.eventFileSOCK_FileRead, AddressOf evFS_FileRead
        AddHandler _client.eventFileSOCK_FileClose, AddressOf evFS_FileClose
        AddHandler _client.eventFileSOCK_FileDelete, AddressOf evFS_FileDelete
        AddHandler _client.eventFileSOCK_FileError, AddressOf evFS_FileError
        AddHandler _client.eventFileSOCK_CAN_CRIS, AddressOf evFS_CAN_CRIS
        AddHandler lvNNDs.DoubleClick, AddressOf lvNNDs_DoubleClick
        AddHandler lvNNDs.MouseDown, AddressOf lvNNDs_MouseDown

        ' Later UI actions (DirMask, StartFileWrite, Send_FS_Mess and others) call through this
        ' field, so it must refer to the client whose events were just attached.
        Me.client = _client
    End Sub

    ' Removes the event and the event handler.
    Public Sub RemoveEvents(ByVal _client As clsFileSOCK)
        ' Detaches exactly the handlers AddEvents attached, then flags the tab as disconnecting.
        RemoveHandler _client.eventFileSOCK_Busy, AddressOf evFS_Busy 'Head
        RemoveHandler _client.eventFileSOCK_Error, AddressOf evFS_Error 'Error/Head
        RemoveHandler _client.eventFileSOCK_Connect, AddressOf evFS_Connect 'String
        RemoveHandler _client.eventFileSOCK_Disconnect, AddressOf evFS_Disconnect 'String
        RemoveHandler _client.eventFileSOCK_AllInfo, AddressOf evFS_AllInfo
        RemoveHandler _client.eventFileSOCK_HV_RAM, AddressOf evFS_HV_RAM
        RemoveHandler _client.eventFileSOCK_AllMask, AddressOf evFS_AllMask
        RemoveHandler _client.eventFileSOCK_MaskDir, AddressOf evFS_MaskDir
        RemoveHandler _client.eventFileSOCK_FileOpen, AddressOf evFS_FileOpen
        RemoveHandler _client.eventFileSOCK_FileWrite, AddressOf evFS_FileWrite
        RemoveHandler _client.eventFileSOCK_FileRead, AddressOf evFS_FileRead
        RemoveHandler _client.eventFileSOCK_FileClose, AddressOf evFS_FileClose
        RemoveHandler _client.eventFileSOCK_FileDelete, AddressOf evFS_FileDelete
        RemoveHandler _client.eventFileSOCK_FileError, AddressOf evFS_FileError
        RemoveHandler _client.eventFileSOCK_CAN_CRIS, AddressOf evFS_CAN_CRIS
        RemoveHandler lvNNDs.DoubleClick, AddressOf lvNNDs_DoubleClick
        RemoveHandler lvNNDs.MouseDown, AddressOf lvNNDs_MouseDown
        isDisconnecting = True
    End Sub

#End Region

#Region " NND List "
    Private cmNNDs As ContextMenu
    ''' <summary>
    ''' The NND menu is rebuilt from scratch on each right click, so repeated clicks never stack
    ''' duplicate "Request CRIS" entries. A left click does nothing.
    ''' </summary>
    Private Sub lvNNDs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFiles.MouseDown
        Dim pt As New Point(e.X, e.Y) 'coordinates for the context menu 

        Select Case e.Button
            Case MouseButtons.Left
                Exit Sub
            Case MouseButtons.Right

                cmNNDs.MenuItems.Clear()

                cmNNDs.MenuItems.Add("Request CRIS ...", AddressOf Me.RemoteRequestCRIS)


        End Select
    End Sub

    Private Sub lvNNDs_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnect.CheckedChanged

    End Sub
#End Region

#Region " lvFiles "
    Private cmFiles As ContextMenu
    ''' <summary>
    ''' Disposes the socket client and marks the tab as disconnecting. The client field is not
    ''' cleared, so later calls through it reach a disposed object.
    ''' </summary>
    Public Sub Terminate()
        client.Dispose()
        isDisconnecting = True
    End Sub

    ''' <summary>
    ''' The connect button is a check-style toggle used only to disconnect. Setting Checked back to
    ''' False raises CheckedChanged again, and the True guard stops that second call from
    ''' disconnecting twice.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnConnect.CheckedChanged

        If btnConnect.Checked = True Then
            client.Disconnect()
            btnConnect.Checked = False
        End If
    End Sub

    Private Sub cbFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFiles.SelectedIndexChanged

        ' An empty Text means no selection, for example right after evFS_AllMask resets the box.
        ' Returning here avoids indexing the mask list with -1.
        If cbFiles.Text = "" Then Exit Sub

        ' cbFiles.Tag holds the raw ";"-separated list from evFS_AllMask, in the same order as the
        ' combo items. For an entry such as "*.CAN/WR", the combo shows "CAN", dirMask becomes
        ' "*.CAN" (text before "/") and dirMode becomes "WR" (last two characters). Each entry
        ' needs a "/" for the Left call to get a non-negative length.
        Dim _arr = Split(cbFiles.Tag, ";")
        Dim t As String = _arr(cbFiles.SelectedIndex)
        dirMask = Microsoft.VisualBasic.Left(t, InStr(t, "/") - 1)
        dirMode = Microsoft.VisualBasic.Right(t, 2)

        lvFiles.Items.Clear()

        lvFiles.Enabled = True

        cmFiles.MenuItems.Clear()

        ' A listing is requested only when "/" sits third from the end, meaning exactly two mode
        ' characters follow it. Otherwise the list is cleared and the mask and mode are kept, but
        ' nothing is fetched.
        If Mid(t, Len(t) - 2, 1) = "/" Then
            ToolStripStatusLabel_Text("...")
            client.DirMask(dirMask)
        End If
        lvFiles.Columns(1).Text = "Files (" & Microsoft.VisualBasic.Right(t, 2) & ")"

    End Sub

    ''' <summary>
    ''' Clears the file list and its menu from any thread. evFS_FileClose and evFS_FileDelete call
    ''' it just before asking the client for a fresh listing.
    ''' </summary>
    Private Sub chlbFiles_Clear()
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_chlbFiles_Clear(AddressOf chlbFiles_Clear)
            Me.Invoke(d)
        Else
            Try
                lvFiles.Items.Clear()
                lvFiles.Enabled = True
                cmFiles.MenuItems.Clear()
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

#Region " IFACE FILE "

#Region " Socket File "
    ''' <summary>
    ''' The helpers called here marshal themselves to the UI thread, so this handler works on
    ''' whatever thread the client raises it from. The same holds for evFS_Error.
    ''' </summary>
    Private Sub evFS_Busy(ByVal _head As modFileSOCK.FS_HEAD)
        MeEnable(True)
        ProgressBar_Hide(0)
        ToolStripStatusLabel_Text("Busy")
    End Sub

    Private Sub evFS_Error(ByVal _error As modFileSOCK.FS_ERROR _
                           , ByVal _head As modFileSOCK.FS_HEAD)
        MeEnable(True)
        ProgressBar_Hide(0)
        ToolStripStatusLabel_Text(_error.ToString)
    End Sub

    ''' <summary>
    ''' Sets the base caption to two 8-character slices of _str, taken from positions 4–11 and 12–19
    ''' and joined with "-". evFS_AllInfo appends to this caption, so it must run after this
    ''' handler.
    ''' </summary>
    Private Sub evFS_Connect(ByVal _str As String)

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFile_Connect(AddressOf evFS_Connect)
            Me.Invoke(d, New Object() {_str})
        Else 'если не требуется вызов мз др потока
            gbFiles.Text = Mid(_str, 4, 8) & "-" & Mid(_str, 12, 8)
            cbFiles.Enabled = True
            btnConnect.Visible = True
            btnConnect.BringToFront()
            TT.SetToolTip(btnConnect, "Disconnect")
        End If
    End Sub

    Private Sub evFS_Disconnect(ByVal _str As String)
        ' During application or tab shutdown no UI update is attempted, because Invoke on a
        ' disposed handle would throw.
        If isDisposing = True Then Exit Sub
        If modStartUp.bDispose = True Then Exit Sub

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFile_Disconnect(AddressOf evFS_Disconnect)
            Try
                Me.Invoke(d, New Object() {_str})
            Catch ex As Exception
            End Try
        Else
            Try
                btnConnect.Visible = False
                ' Clearing the mask makes chlbFiles_SaveFile return immediately until a directory
                ' is chosen again after reconnecting.
                dirMask = ""
                gbFiles.Text = TEXT_WAIT_FILE_SOCK_CONNECT


                DisableAll()
                ' Blanks the settings editors and disables the Refresh and Update menu items, so
                ' no edit can write into NV_RAM while disconnected.
                NV_RAM_Hide()
                ToolStripStatusLabel_Text("Disconnect")

            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Returns the file browser to its pre-connect state. evFS_AllMask must refill cbFiles before
    ''' any directory can be chosen again.
    ''' </summary>
    Private Sub DisableAll()
        lvFiles.Enabled = False
        cbFiles.Enabled = False

        cbFiles.Items.Clear()

        lvFiles.Items.Clear()
        lvFiles.Columns(1).Text = "Files"
        cmFiles.MenuItems.Clear()
    End Sub

    Private Sub evFS_AllInfo(ByVal _str() As String)

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_AllInfo(AddressOf evFS_AllInfo)
            Me.Invoke(d, New Object() {_str})
        Else 'если не требуется вызов мз др потока
            ' Appends _str(0), _str(1) and _str(2) to the caption set by evFS_Connect, so the
            ' array needs at least three elements.
            gbFiles.Text = gbFiles.Text & "   «" & _str(0) & "»   ver. " & _str(1) & " (" & _str(2) & ")"
        End If
    End Sub

    Private Sub evFS_HV_RAM(ByRef _ram() As Byte)

        ' NV_RAM is replaced before the thread check. A call from the socket thread therefore
        ' copies once here and again when re-invoked on the UI thread, both times from the same
        ' array.
        ReDim NV_RAM(UBound(_ram))
        Array.Copy(_ram, NV_RAM, UBound(_ram) + 1)

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_HV_RAM(AddressOf evFS_HV_RAM)
            Me.Invoke(d, New Object() {_ram})
        Else 'если не требуется вызов мз др потока

            ' Only a 2048-byte image is drawn. Because NV_RAM was already replaced above, a
            ' wrong-sized reply still changes NV_RAM but leaves the editors as they were.
            If (UBound(_ram) + 1) <> 2048 Then
                ToolStripStatusLabel_Text("Error size settings")
                Exit Sub
            End If


            NV_RAM_View()

        End If
    End Sub

    Private Sub evFS_AllMask(ByVal _str As String)

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFile_AllMask(AddressOf evFS_AllMask)
            Me.Invoke(d, New Object() {_str})
        Else 'если не требуется вызов мз др потока

            ' Each entry becomes one combo item showing its characters 3–5. The whole string is
            ' kept in Tag (assigned on each pass with the same value) so
            ' cbFiles_SelectedIndexChanged can recover mask and mode by index.
            Dim _arr() As String = Split(_str, ";")
            cbFiles.Items().Clear()
            For ind As Integer = 0 To UBound(_arr)
                cbFiles.Items.Add(Mid(_arr(ind), 3, 3))
                cbFiles.Tag = _str
            Next
            ' Leaving Text empty forces the user to pick a directory. Any selection event this
            ' raises is stopped by the empty-text guard in cbFiles_SelectedIndexChanged.
            cbFiles.Text = ""
            cbFiles.Enabled = True
            ToolStripStatusLabel_Text("Connect OK")
        End If
    End Sub


    ''' <summary>
    ''' A Nothing array means the directory is empty. Otherwise each entry is "name&lt;TAB&gt;size"
    ''' and becomes one row whose column 0 is blank.
    ''' </summary>
    Private Sub evFS_MaskDir(ByRef _files() As String)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFile_MaskDir(AddressOf evFS_MaskDir)
            Me.Invoke(d, New Object() {_files})
        Else 'если не требуется вызов мз др потока
            cmFiles.MenuItems.Clear()
            lvFiles.SuspendLayout()
            lvFiles.Items.Clear()
            lvFiles.Enabled = True
            If (_files) Is Nothing Then
                ToolStripStatusLabel_Text("Empty")
            Else
                For i As Integer = 0 To UBound(_files)
                    Dim _arr() As String = Split(_files(i), vbTab)
                    lvFiles.Items.Add("")
                    lvFiles.Items(i).SubItems.Add(_arr(0))
                    ' The size string is shifted right by 10, giving whole KiB rounded down:
                    ' "5000" shows 4. The exact byte count goes to Tag, where chlbFiles_SaveFile
                    ' reads it as fileLen, and to the tooltip as "5000 bytes".
                    lvFiles.Items(i).SubItems.Add(Val(_arr(1) >> 10))
                    lvFiles.Items(i).Tag = Val(_arr(1))
                    lvFiles.Items(i).ToolTipText = _arr(1) & " bytes"
                Next
                ToolStripStatusLabel_Text(UBound(_files) + 1 & " file(s)")
            End If
            lvFiles.ResumeLayout(False)
        End If
    End Sub

    Private Sub ArrayFirmWarePrepare()
        ' Allocates a 2^22 = 4,194,304-byte buffer. modBoot.BOOT_ARM_HexToArray converts the
        ' application hex file into it and returns the number of bytes used, which becomes fileLen
        ' and so limits what evFS_FileWrite sends.
        ReDim fileArr(2 ^ 22 - 1)
        fileLen = modBoot.BOOT_ARM_HexToArray(fileArr, bootInfo.APP, True)

        fileOffset = 0

    End Sub

    '
    '   REMOTE: CRIS
    '
    Private Sub RemoteRequestCRIS(ByVal sender As Object, ByVal e As EventArgs)
        ' Empties the NND list before asking for fresh data, so evFS_CAN_CRIS fills it from a
        ' clean state.
        lvNNDs.SuspendLayout()
        lvNNDs.Items.Clear()
        lvNNDs.ResumeLayout()

        client.RequestCRIS(255)
    End Sub

    '
    '   REMOTE: Firmware_Update 
    '
    Private Sub FirmWareUpdate(ByVal sender As Object, ByVal e As EventArgs)

        ' Without the hex file on disk nothing is started and no message is shown.
        If My.Computer.FileSystem.FileExists(bootInfo.APP.pathHex) = False Then
            Exit Sub
        End If
        cbFiles.Enabled = False
        lvFiles.Enabled = False
        ' Routes the coming evFS_FileOpen to ArrayFirmWarePrepare. fileAccess is also set to Read,
        ' so evFS_FileClose reloads the listing afterwards.
        bFWU = True
        fileName = "FA000000.BIN"
        fileMode = OpenMode.Random
        fileAccess = OpenAccess.Read

        ' Only asks the device to open the remote file. The data is built and the first chunk sent
        ' from evFS_FileOpen once the client reports the open.
        Call client.StartFileWrite(fileName)

    End Sub
    '
    '   REMOTE: ADD file 
    '

    Private Sub chlbFiles_AddFile(ByVal sender As Object, ByVal e As EventArgs)

        ' The filter shows only files matching the current directory mask, e.g. "(*.CAN)|*.CAN".
        OpenFileDialog1.Filter = "(" & dirMask & ")|" & dirMask
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If Len(OpenFileDialog1.FileName) = 0 Then
                Exit Sub
            End If

            fileLen = 0
            fileName = ""
            ' An upload starts only when the client is in CONNECT_OK phase. In any other phase the
            ' chosen file is ignored without a message.
            If client.FAZA = modFileSOCK.FS_FAZA.CONNECT_OK Then
                cbFiles.Enabled = False
                lvFiles.Enabled = False

                ' The remote name is the last segment of the local path.
                Dim _arr() As String = Split(OpenFileDialog1.FileName, "\")
                fileName = _arr(UBound(_arr))
                fileLen = My.Computer.FileSystem.GetFileInfo(OpenFileDialog1.FileName).Length

                ' Accepts files longer than 100 bytes whose name has at most 12 characters.
                ' "ABCDEFGH.CAN" (12) passes, while "ABCDEFGHI.CAN" (13) is rejected.
                If (fileLen > 100) AndAlso (Len(fileName) <= 12) Then
                    fileMode = OpenMode.Random
                    fileAccess = OpenAccess.Read
                    fileOffset = 0
                    bFWU = False
                    ' The file contents are read later in evFS_FileOpen from
                    ' OpenFileDialog1.FileName, so that dialog must keep its path until the open
                    ' is reported.
                    Call client.StartFileWrite(fileName)
                Else
                    Call MsgBox("Bad file")
                    If client.FAZA = modFileSOCK.FS_FAZA.CONNECT_OK Then
                        cbFiles.Enabled = True
                        lvFiles.Enabled = True
                    End If

                End If
            End If
        End If


    End Sub


    '
    '   REMOTE: DEL File
    '
    Private Sub chlbFiles_DeleteFile(ByVal sender As Object, ByVal e As EventArgs)
        ' Controls stay disabled until evFS_FileDelete re-enables them and reloads the listing.
        ' The menu offers Delete only when an item is selected, which this line relies on.
        MeEnable(False)
        fileName = lvFiles.SelectedItems.Item(0).SubItems(1).Text
        client.FileDelete(fileName)
    End Sub


    '
    '   REMOTE: save File
    '
    Private Sub chlbFiles_SaveFile(ByVal sender As Object, ByVal e As EventArgs)

        ' The menu can outlive the state it was built for, so mask, selection and enabled state
        ' are checked again here.
        If dirMask = "" Then Exit Sub
        If lvFiles.SelectedItems.Count = 0 Then Exit Sub
        If lvFiles.Enabled = False Then Exit Sub


        ' This local shadows the fileName field, so the field keeps whatever name the last
        ' transfer used.
        Dim fileName As String = lvFiles.SelectedItems.Item(0).SubItems(1).Text
        SaveFileDialog1.FileName = fileName
        SaveFileDialog1.Filter = "(" & dirMask & ")|" & dirMask
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim tmp As Boolean = SaveFileDialog1.CheckFileExists
            If client.FAZA = modFileSOCK.FS_FAZA.CONNECT_OK Then
                cbFiles.Enabled = False
                lvFiles.Enabled = False

                fileMode = OpenMode.Random
                fileAccess = OpenAccess.Write

                fileID = FreeFile()

                ' The exact byte count that evFS_MaskDir stored in Tag. evFS_FileOpen sizes the
                ' receive buffer from it and ProgressBar_Value uses it as Maximum.
                fileLen = lvFiles.SelectedItems.Item(0).Tag
                bFWU = False
                Call client.StartFileRead(fileName)
            Else
                fileName = ""
            End If
        End If
    End Sub

    Private Sub chlbFiles_FindInFile(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub chlbFiles_ViewPosition(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' cmFiles.Tag records which row the menu was built for, or -1 for the empty-area menu. When
    ''' the selection moves to a different row the menu is cleared, so Delete or Save cannot act on
    ''' a row it was not built for.
    ''' </summary>
    Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvFiles.SelectedIndexChanged

        If lvFiles.SelectedItems.Count = 0 Then
            If cmFiles.Tag <> -1 Then
                cmFiles.MenuItems.Clear()
            End If

            ToolStripStatusLabel_Text("")
            Exit Sub
        End If


        ToolStripStatusLabel_Text(lvFiles.SelectedItems(0).SubItems(1).Text & " ... " & lvFiles.SelectedItems(0).ToolTipText)

        If cmFiles.Tag <> lvFiles.SelectedItems(0).Index Then
            cmFiles.MenuItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds cmFiles from dirMode on each right click. With "WR" and no selection it offers Add
    ''' and FirmWare Update. With a row selected it offers Delete and Save, plus Find when the
    ''' directory shown is "CAN". "RD" offers Delete and Save, and "--" offers nothing.
    ''' </summary>
    Private Sub lvFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFiles.MouseDown
        Dim pt As New Point(e.X, e.Y) 'coordinates for the context menu 

        Select Case e.Button
            Case MouseButtons.Left

            Case MouseButtons.Right

                cmFiles.MenuItems.Clear()

                If lvFiles.SelectedItems.Count = 0 Then
                    If Microsoft.VisualBasic.Left(dirMode, 1) = "W" Then
                        cmFiles.MenuItems.Add("Add file ...", AddressOf Me.chlbFiles_AddFile)
                        cmFiles.MenuItems.Add("FirmWare Update ...", AddressOf Me.FirmWareUpdate)
                    End If
                    cmFiles.Tag = -1
                Else
                    If Microsoft.VisualBasic.Right(dirMode, 1) = "D" Or dirMode = "WR" Then
                        cmFiles.MenuItems.Add("Delete file", AddressOf Me.chlbFiles_DeleteFile)
                    End If
                    ' InStr returns a position; any non-zero value counts as True, so "R" in
                    ' either position enables Save.
                    If InStr(dirMode, "R") Then
                        cmFiles.MenuItems.Add("Save file ...", AddressOf Me.chlbFiles_SaveFile)
                        If cbFiles.Text = "CAN" Then
                            cmFiles.MenuItems.Add("Find in file ...", AddressOf Me.chlbFiles_FindInFile)
                        End If
                    End If
                    cmFiles.Tag = lvFiles.SelectedItems(0).Index
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Re-enabling clears SaveFileDialog1.FileName. evFS_FileClose therefore writes the downloaded
    ''' file before calling this with True.
    ''' </summary>
    Private Sub MeEnable(ByVal _mode As Boolean)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_MeEnable(AddressOf MeEnable)
            Me.Invoke(d, New Object() {_mode})
        Else
            cbFiles.Enabled = _mode
            lvFiles.Enabled = _mode
            If _mode = True Then
                SaveFileDialog1.FileName = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The byte array is a sequence of FS_NND records of Marshal.SizeOf bytes each, parsed through
    ''' one unmanaged buffer. A trailing partial record makes Marshal.Copy throw; the Catch ends the
    ''' loop and keeps the rows already added.
    ''' </summary>
    Private Sub evFS_CAN_CRIS(ByRef _data() As Byte)

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_evFS_CAN_CRIS(AddressOf evFS_CAN_CRIS)
            Me.Invoke(d, New Object() {_data})
            Exit Sub
        End If

        cmNNDs.MenuItems.Clear()

        If (_data) Is Nothing Then
            ToolStripStatusLabel_Text("Empty")
            Exit Sub
        End If

        lvNNDs.SuspendLayout()
        lvNNDs.Items.Clear()

        lvNNDs.Enabled = False
        Try
            Dim _nnd As New modFS_HV_RAM.FS_NND(0)
            Dim Size As Integer = Marshal.SizeOf(_nnd)
            Dim Temp As IntPtr = Marshal.AllocHGlobal(Size)
            Dim offset As Integer = 0
            Dim i As Integer = 0
            While (offset < _data.Length)
                Marshal.Copy(_data, offset, Temp, Size)
                _nnd = DirectCast(Marshal.PtrToStructure(Temp, GetType(modFS_HV_RAM.FS_NND)), modFS_HV_RAM.FS_NND)
                lvNNDs.Items.Add(_nnd.nnd.ToString("X2"))

                Dim _str As String = ChrW(_nnd.Name(0)) & ChrW(_nnd.Name(1)) & ChrW(_nnd.Name(2)) & ChrW(_nnd.Name(3)) & ChrW(_nnd.Name(4)) & ChrW(_nnd.Name(5)) & ChrW(_nnd.Name(6)) & ChrW(_nnd.Name(7))
                lvNNDs.Items(i).SubItems.Add(_str)

                ' A first byte of 0xFF marks an empty field, shown as "----". Otherwise the four
                ' bytes are shown as characters. The PCB field is shown as "a.b  cd".
                If _nnd.VerAPP(0) = &HFF Then
                    _str = "----"
                Else
                    _str = ChrW(_nnd.VerAPP(0)) & ChrW(_nnd.VerAPP(1)) & ChrW(_nnd.VerAPP(2)) & ChrW(_nnd.VerAPP(3))
                End If
                lvNNDs.Items(i).SubItems.Add(_str)

                If _nnd.VerBoot(0) = &HFF Then
                    _str = "----"
                Else
                    _str = ChrW(_nnd.VerBoot(0)) & ChrW(_nnd.VerBoot(1)) & ChrW(_nnd.VerBoot(2)) & ChrW(_nnd.VerBoot(3))
                End If
                lvNNDs.Items(i).SubItems.Add(_str)

                If _nnd.PCB(0) = &HFF Then
                    _str = "----"
                Else
                    _str = ChrW(_nnd.PCB(0)) & "." & ChrW(_nnd.PCB(1)) & "  " & ChrW(_nnd.PCB(2)) & ChrW(_nnd.PCB(3))
                End If
                lvNNDs.Items(i).SubItems.Add(_str)

                lvNNDs.Items(i).SubItems.Add(_nnd.idMCU)

                _str = _nnd.Serial(0).ToString("X2") & _nnd.Serial(1).ToString("X2") & _nnd.Serial(2).ToString("X2") & _nnd.Serial(3).ToString("X2")
                lvNNDs.Items(i).SubItems.Add(_str)

                i += 1
                offset += Size
            End While
            Marshal.FreeHGlobal(Temp)
        Catch ex As Exception

        End Try

        lvNNDs.Enabled = True


        lvNNDs.ResumeLayout(False)

        ' The count divides total length by 32, e.g. 96 bytes shows "3 NND(s)".
        ToolStripStatusLabel_Text(CStr(_data.Length / 32) & " NND(s)")
    End Sub

#End Region

#Region " Socket File Socket CallBack "
    Private Sub evFS_FileOpen(ByVal file As String)

        ' Start time for the duration that evFS_FileClose reports.
        fileTimeStart = DateAndTime.Timer
        ToolStripStatusLabel_Text("...")
        '
        If bFWU = True Then
            ' For firmware, the image is built and a fake OK header is passed to evFS_FileWrite,
            ' which sends the first chunk immediately.
            Call ArrayFirmWarePrepare()
            Dim head As modFileSOCK.FS_HEAD
            head.mask = modFileSOCK.FS_MASK.OK
            Call evFS_FileWrite(file, head)
            Exit Sub
        End If

        Select Case fileAccess
            Case OpenAccess.Read
                ' For an upload the whole local file is loaded, then a fake OK header makes
                ' evFS_FileWrite send the first chunk. For a download only the buffer is sized
                ' here, and chunks arrive through evFS_FileRead.
                fileArr = My.Computer.FileSystem.ReadAllBytes(OpenFileDialog1.FileName)

                Dim head As modFileSOCK.FS_HEAD
                head.mask = modFileSOCK.FS_MASK.OK
                Call evFS_FileWrite(file, head)

            Case OpenAccess.Write
                ReDim fileArr(fileLen - 1)

        End Select
        '
    End Sub

    ''' <summary>
    ''' Called once to start and then again for each device acknowledgement. If the reply carries
    ''' the BUSY bit, its info field replaces fileOffset, so the next chunk resumes where the device
    ''' says.
    ''' </summary>
    Private Sub evFS_FileWrite(ByVal file As String, ByVal head As modFileSOCK.FS_HEAD)

        If (head.mask And modFileSOCK.FS_MASK.BUSY) <> 0 Then
            fileOffset = head.info
        End If


        Dim Len As Integer
        ' Chunks are at most 512 bytes. With fileLen 1300 the chunks cover 0–511, 512–1023 and
        ' 1024–1299 (276 bytes). The next call computes Len 0 and sends the CRC message.
        If fileLen - fileOffset >= 512 Then
            Len = 512
        Else
            Len = fileLen - fileOffset
        End If

        If Len > 0 Then
            Dim data(Len - 1) As Byte
            head.pd = Asc("|")
            head.comm = modFileSOCK.FS_COMM.WRITE_FILE
            head.mask = modFileSOCK.FS_MASK.REQUEST Or modFileSOCK.FS_MASK.BUSY
            head.info = fileOffset
            head.len = Len

            Array.Copy(fileArr, fileOffset, data, 0, Len)

            Call client.ContinueFileWrite(head, data)
            ' The progress bar shows the chunk's start offset, since fileOffset is advanced only
            ' after sending.
            ProgressBar_Value(fileOffset)
            fileOffset += Len
        Else
            '
            ' close - send CRC
            '
            head.pd = Asc("|")
            head.comm = modFileSOCK.FS_COMM.CRC
            head.mask = modFileSOCK.FS_MASK.REQUEST
            ' With all data sent, the closing message carries client.CRC32 in info and no payload.
            head.info = client.CRC32
            head.len = 0
            Call client.Send_FS_Mess(head, Nothing)

            '
        End If
    End Sub

    Private Sub evFS_FileRead(ByVal _file As String, ByVal _head As modFileSOCK.FS_HEAD, ByRef _data() As Byte)
        Dim _len As Integer = (UBound(_data) + 1)

        Dim _offset As Long = CLng(_head.info)
        ' Offsets outside 0..buffer length are dropped. An offset exactly equal to the length is
        ' allowed, so a chunk can extend the buffer.
        If _offset < 0 OrElse _offset > CLng(UBound(fileArr)) + 1 Then
            Exit Sub
        End If

        ' Grows the buffer when a chunk runs past its end. With 1000 bytes and a 200-byte chunk at
        ' 900, it is resized to 1100 bytes.
        If _head.info + _len > UBound(fileArr) + 1 Then
            ReDim Preserve fileArr(_head.info + UBound(_data))
        End If

        Array.Copy(_data, 0, fileArr, _head.info, _len)

        Call ProgressBar_Value(_head.info)
    End Sub

    Private Sub evFS_FileClose(ByVal file As String)
        ProgressBar_Hide(0)
        If bFWU = False Then

            If fileAccess = OpenAccess.Write Then
                Try

                    ' The existing target is deleted first, with any error ignored. WriteAllBytes
                    ' is called with append True, so without this delete the download would be
                    ' added to the old contents.
                    Kill(SaveFileDialog1.FileName)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.WriteAllBytes(SaveFileDialog1.FileName, fileArr, True)


            End If
        Else
            Call client.FirmWareUpdate(True)
        End If


        ' Unless the client is disconnecting, controls are re-enabled. After an upload (Read
        ' access, including firmware) the listing is cleared and requested again so the new file
        ' appears.
        If client.FAZA <> modFileSOCK.FS_FAZA.DISCONNECTING Then
            MeEnable(True)
            If fileAccess = OpenAccess.Read Then
                Call chlbFiles_Clear()
                client.DirMask(dirMask)
            End If
        End If
        ' Elapsed seconds truncated to hundredths: 3.14159 s becomes 314 after scaling, shown as
        ' "3.14 sec".
        ToolStripStatusLabel_Text(Int(CStr(DateAndTime.Timer - fileTimeStart) * 100) / 100 & " sec")
    End Sub

    Private Sub evFS_FileDelete(ByVal file As String)
        MeEnable(True)
        Call chlbFiles_Clear()
        client.DirMask(dirMask)
    End Sub

    Private Sub evFS_FileError(ByVal file As String)
        ProgressBar_Hide(0)
        ToolStripStatusLabel_Text("Error File")
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' The Static values survive between calls. A value of 0 marks a new transfer and resets the
    ''' speed baseline.
    ''' </summary>
    Private Sub ProgressBar_Value(ByVal val As Integer)
        Static datetime As DateTime = Now
        Static tBefore As Integer = 0
        Static sp As Integer = 0

        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ProgressBar_Value(AddressOf ProgressBar_Value)
            Me.Invoke(d, New Object() {val})
        Else
            If val = 0 Then
                datetime = Now
                sp = 0
            End If

            ' The progress bar and status label are shared with other tabs, so they are touched
            ' only while this tab is selected.
            If TabControlParent.SelectedTab.Name = Me.Name Then
                ' The range check uses the bounds left by the previous call, before Maximum is
                ' reset to fileLen. A value outside them switches the bar to marquee style instead
                ' of setting Value.
                If (val <= ProgressBarParent.Maximum) AndAlso (val >= ProgressBarParent.Minimum) Then
                    ProgressBarParent.Style = ProgressBarStyle.Blocks
                    ProgressBarParent.Value = 0
                    ProgressBarParent.Minimum = 0
                    ProgressBarParent.Maximum = fileLen
                    ProgressBarParent.Value = val
                    ProgressBarParent.Visible = True
                Else
                    ProgressBarParent.Style = ProgressBarStyle.Marquee
                End If

                ' Speed text is refreshed at most once per wall-clock second. For example, 51200
                ' bytes after 4 seconds shows "51200 bytes  12800 b/s".
                If tBefore <> Now.Second Then
                    tBefore = Now.Second
                    If val = 0 Then
                        ToolStripStatusLabel.Text = ""
                        Exit Sub
                    End If

                    Dim _tp As TimeSpan = Now - datetime

                    sp = val / _tp.TotalSeconds

                    ToolStripStatusLabel.Text = val.ToString & " bytes  "
                    ToolStripStatusLabel.Text += sp.ToString & " b/s "

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The argument is not used. The bar is hidden only if this tab owns it at the moment.
    ''' </summary>
    Private Sub ProgressBar_Hide(ByVal val As Integer)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ProgressBar_Hide(AddressOf ProgressBar_Hide)
            Me.Invoke(d, New Object() {val})
        Else
            If TabControlParent.SelectedTab.Name = Me.Name Then
                ProgressBarParent.Visible = False
                ProgressBarParent.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The status bar is shared, so leaving the tab clears this tab's progress and text.
    ''' </summary>
    Private Sub tabSockFiles_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

        ProgressBar_Hide(0)
        ToolStripStatusLabel_Text("")

    End Sub

    ''' <summary>
    ''' Messages raised while another tab is selected are dropped rather than queued.
    ''' </summary>
    Private Sub ToolStripStatusLabel_Text(ByVal _str As String)
        If Me.InvokeRequired Then
            Dim d As New DELEGATE_ToolStripStatusLabel_Text(AddressOf ToolStripStatusLabel_Text)
            Me.Invoke(d, New Object() {_str})
        ElseIf TabControlParent.SelectedTab.Name = Me.Name Then
            ToolStripStatusLabel.Text = _str
        End If
    End Sub

    Friend Sub SetBootInfo(ByRef _bInfo As modBoot.BOOT_INFO_STRUCT)
        bootInfo = _bInfo
    End Sub

#Region " EEPROM IFACE for FILE Head/Sock "
    ''' <summary>
    ''' Blanks the editors, then asks for settings page 0. The reply comes through evFS_HV_RAM,
    ''' which redraws through NV_RAM_View.
    ''' </summary>
    Private Sub tsmiRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiRefresh.Click

        NV_RAM_Hide()

        Dim head As modFileSOCK.FS_HEAD

        head.pd = Asc("|")
        head.comm = modFileSOCK.FS_COMM.FS_COMM_NV_PAGE0
        head.mask = modFileSOCK.FS_MASK.REQUEST
        head.len = 0

        Call client.Send_FS_Mess(head, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the first 512 bytes of NV_RAM with CONFIRM and REQUEST set. The literal offsets
    ''' written by the LAN, name, connection, CAN and remote-server editors (0x34 to 0xFF) all lie
    ''' inside that range.
    ''' </summary>
    Private Sub tsmiUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiUpdate.Click
        NV_RAM_Hide()

        Dim head As modFileSOCK.FS_HEAD

        head.pd = Asc("|")
        head.comm = modFileSOCK.FS_COMM.FS_COMM_NV_PAGE0
        head.mask = modFileSOCK.FS_MASK.CONFIRM Or modFileSOCK.FS_MASK.REQUEST
        head.len = 512

        Dim _data() As Byte
        ReDim _data(511)

        Array.Copy(NV_RAM, _data, 512)


        Call client.Send_FS_Mess(head, _data)

    End Sub
#Region " NAME "
    ''' <summary>
    ''' A double click makes the name editable. Enter commits the edit in tbName_KeyDown.
    ''' </summary>
    Private Sub tbName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbName.DoubleClick
        tbName.BackColor = BACK_COLOR_ACTIVE
        tbName.ReadOnly = False
    End Sub

    Private Sub tbName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbName.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Writes the text into the nv_name field, padded with zeros to LEN_NV_NAME. Focus then
            ' moves to cbFiles, which fires tbName_Leave; that handler sees the pink background
            ' and keeps the edit.
            Call UpdateName(sender.Text, nv_name, LEN_NV_NAME)
            Call NV_RAM_View()
            tbName.BackColor = BACK_COLOR_CHANGE
            ctsMain.Items("tsmiUpdate").Enabled = True
            cbFiles.Focus()
        End If
    End Sub

    Private Sub tbName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbName.Leave
        tbName.ReadOnly = True
        ' If the user left without pressing Enter, the box is redrawn from NV_RAM, discarding the
        ' typed text.
        If tbName.BackColor <> BACK_COLOR_CHANGE Then
            tbName.BackColor = BACK_COLOR_DISABLE
            Call NV_RAM_View()
        End If
    End Sub
#End Region
#Region " LAN "

    Private Sub dgvLAN_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles dgvLAN.CellValidating
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex < 0 Then Exit Sub

        Select Case e.ColumnIndex
            ' Only the address column is checked. Column 0 holds fixed labels that NV_RAM_View
            ' sets.
            Case 1                              'IP
                e.Cancel = Not ValidatedTextIP(sender, e)
            Case Else

        End Select
    End Sub

    Private Sub dgvLAN_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLAN.CellValueChanged
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex < 0 Then Exit Sub

        ' Refresh being enabled means settings are loaded; NV_RAM_View enables it only at its end.
        ' Values written during a fresh load or by NV_RAM_Hide therefore take the colouring branch
        ' and never write back into NV_RAM.
        If ctsMain.Items("tsmiRefresh").Enabled = True Then

            Select Case e.ColumnIndex
                Case 1
                    dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_CHANGE
                    ' Row r is stored at 0x80 + 4·r, so row 2 (Default Gateway) lands at
                    ' 0x88–0x8B.
                    Call UpdateIP(dgv.Item(e.ColumnIndex, e.RowIndex).Value, &H80 + e.RowIndex * 4)
                Case Else
            End Select

            Call NV_RAM_View()
            dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_CHANGE
            ctsMain.Items("tsmiUpdate").Enabled = True
        Else
            If dgv.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then
                dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_DISABLE
            Else
                If e.ColumnIndex = 1 Then
                    dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_ACTIVE
                End If
            End If
        End If
    End Sub
#End Region
#Region " GSM "
    Private Sub dgvGSM_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvGSM.CellValidating
    End Sub

    ''' <summary>
    ''' Same loaded-gate pattern as dgvLAN. Row r is offset by r·SIZE_NV_GSM_ALL from the first GSM
    ''' record. The enable checkbox is stored as 1 or 0, and name and phone are written through
    ''' UpdateName with their field sizes.
    ''' </summary>
    Private Sub dgvGSM_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGSM.CellValueChanged
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex < 0 Then Exit Sub

        If ctsMain.Items("tsmiRefresh").Enabled = True Then
            Select Case e.ColumnIndex
                Case 0
                    NV_RAM(nv_gsm1_en + e.RowIndex * SIZE_NV_GSM_ALL) = (IIf(CBool(dgv.Item(e.ColumnIndex, e.RowIndex).Value), 1, 0))
                Case 1
                    Call UpdateName(dgv.Item(e.ColumnIndex, e.RowIndex).Value, nv_gsm1_name + e.RowIndex * SIZE_NV_GSM_ALL, SIZE_NV_GSM_NAME)
                Case 2
                    Call UpdateName(dgv.Item(e.ColumnIndex, e.RowIndex).Value, nv_gsm1_phone + e.RowIndex * SIZE_NV_GSM_ALL, SIZE_NV_GSM_PHONE)
            End Select

            Call NV_RAM_View()
            dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_CHANGE
            ctsMain.Items("tsmiUpdate").Enabled = True
        Else
            If dgv.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then
                dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_DISABLE
            Else
                dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_ACTIVE
            End If
        End If
    End Sub
#End Region
#Region " CONN "

    Private Sub dgvConn_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles dgvConn.CellValidating
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex < 0 Then Exit Sub
        Dim _v As UShort

        ' Columns 3–5 must be integers that survive masking to 16 bits. "70000" masks to 4464 and
        ' is rejected. Text that cannot be converted throws, which is also treated as invalid.
        If e.ColumnIndex > 2 Then
            Try
                _v = e.FormattedValue And &HFFFF
            Catch ex As Exception
                e.Cancel = True
                Exit Sub
            End Try

            If _v <> e.FormattedValue Then
                e.Cancel = True
                Exit Sub
            End If

        End If
        Select Case e.ColumnIndex
            Case 2                              'IP
                e.Cancel = Not ValidatedTextIP(sender, e)
            Case 3
                If (Val(e.FormattedValue) >= 0) AndAlso (Val(e.FormattedValue) <= &HFFFF) Then

                Else
                    e.Cancel = True
                End If
            ' Column 4 must be at least 1 and no greater than the column-5 value stored at 0xCC +
            ' 16·r + 2. Column 5 must be at least 10 and no less than the column-4 value at 0xCC +
            ' 16·r. Each check is made against the partner value already in NV_RAM, so the stored
            ' pair stays ordered.
            Case 4
                Dim i As Integer = &HCC + e.RowIndex * &H10 + 2
                Dim v As UShort = NV_RAM(i) + (CUShort(NV_RAM(i + 1)) << 8)

                If Val(e.FormattedValue) <= v AndAlso e.FormattedValue >= 1 Then

                Else
                    e.Cancel = True
                End If
            Case 5
                Dim i As Integer = &HCC + e.RowIndex * &H10 + 0
                Dim v As UShort = NV_RAM(i) + (CUShort(NV_RAM(i + 1)) << 8)

                If Val(e.FormattedValue) >= v AndAlso e.FormattedValue >= 10 Then

                Else
                    e.Cancel = True
                End If
            Case Else

        End Select
    End Sub

    Private Sub dgvConn_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConn.CellValueChanged
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex < 0 Then Exit Sub

        If ctsMain.Items("tsmiRefresh").Enabled = True Then

            Select Case e.ColumnIndex
                Case 0
                    ' Each row is a 16-byte record from 0xC0 + 16·r: enable flag at +0, IP at
                    ' +4..+7, column 3 at +8, column 4 at +0xC, column 5 at +0xE. Values are
                    ' stored low byte first, so 8080 (0x1F90) becomes 0x90 then 0x1F.
                    NV_RAM((&HC0 + (e.RowIndex * &H10))) = (IIf(dgv.Item(e.ColumnIndex, e.RowIndex).Value, 1, 0))
                Case 2
                    Call UpdateIP(dgv.Item(e.ColumnIndex, e.RowIndex).Value, &HC4 + e.RowIndex * &H10)
                Case 3
                    NV_RAM(&HC8 + e.RowIndex * &H10 + 0) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value And &HFF)
                    NV_RAM(&HC8 + e.RowIndex * &H10 + 1) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value >> 8 And &HFF)
                Case 4
                    NV_RAM(&HCC + e.RowIndex * &H10 + 0) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value And &HFF)
                    NV_RAM(&HCC + e.RowIndex * &H10 + 1) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value >> 8 And &HFF)
                Case 5
                    NV_RAM(&HCC + e.RowIndex * &H10 + 2) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value And &HFF)
                    NV_RAM(&HCC + e.RowIndex * &H10 + 3) = (dgv.Item(e.ColumnIndex, e.RowIndex).Value >> 8 And &HFF)
                Case Else
            End Select

            Call NV_RAM_View()
            dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_CHANGE
            ctsMain.Items("tsmiUpdate").Enabled = True
        Else
            If dgv.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then
                dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_DISABLE
            Else
                dgv.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = BACK_COLOR_ACTIVE
            End If
        End If
    End Sub
#End Region


    Private Function ValidatedTextIP(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) As Boolean
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim _arr() As String = Split(e.FormattedValue, ".")
        If UBound(_arr) <> 3 Then Return False
        For i As Integer = 0 To 3
            If _arr(i) Is Nothing Then Return False
            If _arr(i) = "" Then Return False
            Dim _d As Integer = Val(_arr(i))
            If _d < 0 OrElse _d > 255 Then Return False
        Next
        Return True
    End Function

    Private Function UpdateIP(ByVal str As String, ByVal offset As Integer) As Boolean
        Dim _arr() As String = Split(str, ".")
        If UBound(_arr) <> 3 Then Return False
        For i As Integer = 0 To 3
            If _arr(i) Is Nothing Then Return False
            If _arr(i) = "" Then Return False
            Dim _d As Integer = Val(_arr(i))
            If _d < 0 OrElse _d > 255 Then Return False
            NV_RAM(offset + i) = _d
        Next

        Return True
    End Function

    ''' <summary>
    ''' Null or empty text leaves the field untouched. Otherwise the whole field is zeroed, then up
    ''' to len characters are copied as the low byte of their character code. With len 16, "ABC"
    ''' gives 41 42 43 followed by 13 zero bytes, and longer text is cut at 16.
    ''' </summary>
    Private Function UpdateName(ByVal str As String, ByVal offset As Integer, ByVal len As Integer) As Boolean

        Dim _arr() As String = Split(str, ".")
        If str Is Nothing OrElse str.Length = 0 Then Return False
        For i As Integer = 0 To len - 1
            NV_RAM(offset + i) = &H0
        Next
        If len > str.Length Then len = str.Length
        For i As Integer = 1 To len
            Dim _b As Byte
            _b = Asc(Mid(str, i, 1)) And &HFF
            NV_RAM(offset + i - 1) = _b
        Next

        Return True
    End Function

    Private Sub chbCAN_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbCAN.CheckedChanged
        Dim chb As CheckBox = CType(sender, CheckBox)

        If ctsMain.Items("tsmiRefresh").Enabled = True Then
            ' Indeterminate is the state NV_RAM_Hide sets, so that state change never touches
            ' NV_RAM.
            If chb.CheckState = CheckState.Indeterminate Then Exit Sub
            Select Case chb.CheckState
                Case CheckState.Checked
                    ' Checked clears bit 1 and sets bit 2 of byte 0x34, and Unchecked clears bit
                    ' 2. For example 0x03 becomes 0x05 when checked. NV_RAM_View reads only bit 2
                    ' back.
                    NV_RAM(&H34) = NV_RAM(&H34) And &HFD
                    NV_RAM(&H34) = NV_RAM(&H34) Or &H4
                Case CheckState.Unchecked
                    NV_RAM(&H34) = NV_RAM(&H34) And &HFB
            End Select

            Call NV_RAM_View()
            ctsMain.Items("tsmiUpdate").Enabled = True
        End If
    End Sub
    Private Sub chbCAN_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbCAN.CheckStateChanged
    End Sub

    Private Sub tbCAN_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbCAN.TextChanged
        Dim tb As TextBox = CType(sender, TextBox)

        If ctsMain.Items("tsmiRefresh").Enabled = True Then
            ' Runs on each text change. Text without ":" is ignored. Otherwise the address goes to
            ' 0x78–0x7B and the port is stored low byte first at 0x7C and 0x7D.
            Dim _arr() As String = Split(tb.Text, ":")
            If UBound(_arr) < 1 Then Exit Sub

            Call UpdateIP(_arr(0), &H78)

            NV_RAM(&H7C) = Val(_arr(1)) And &HFF
            NV_RAM(&H7D) = Val(_arr(1)) >> 8 And &HFF

            Call NV_RAM_View()
            tb.BackColor = BACK_COLOR_CHANGE
            ctsMain.Items("tsmiUpdate").Enabled = True
        Else
            If tb.Text Is Nothing Then
                tb.BackColor = BACK_COLOR_DISABLE
            Else
                tb.BackColor = BACK_COLOR_ACTIVE
            End If
        End If

    End Sub
    Private Sub tbCAN_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles tbCAN.Validating
    End Sub

    ''' <summary>
    ''' Redraws every editor from NV_RAM. It expects the full 2048-byte image that evFS_HV_RAM
    ''' checks for.
    ''' </summary>
    Private Sub NV_RAM_View()

        Dim ind As Integer
        Dim b As Boolean
        Dim str As String

        '
        '   GSM
        '
        ind = &H100
        ' Four GSM records of 32 bytes from 0x100: enable byte at +0, name at +4, phone at +16.
        ' Record 2 therefore starts at 0x140.
        For i As Integer = 0 To 3
            ' Any non-zero byte shows as checked.
            b = NV_RAM(ind)
            dgvGSM.Item(0, i).Value = b

            ind += 4
            dgvGSM.Item(1, i).Value = nv_to_str(ind, SIZE_NV_GSM_NAME)

            ind += 12
            dgvGSM.Item(2, i).Value = nv_to_str(ind, SIZE_NV_GSM_PHONE)

            ind += 16

        Next
        dgvGSM.Enabled = True


        '
        'CONN
        '

        ind = &HC0
        For i As Integer = 0 To 3
            b = NV_RAM(ind)
            dgvConn.Item(0, i).Value = b
            dgvConn.Item(0, i).ReadOnly = False

            dgvConn.Item(1, i).Value = ""
            dgvConn.Item(2, i).Value = NV_RAM(ind + &H4) & "." & NV_RAM(ind + &H5) & "." & NV_RAM(ind + &H6) & "." & NV_RAM(ind + &H7)
            ' Two bytes are combined low byte first, so 0x90, 0x1F shows 8080. The trailing & ""
            ' turns the number into cell text.
            dgvConn.Item(3, i).Value = (NV_RAM(ind + &H8) + (CUShort(NV_RAM(ind + &H9)) << 8)) & ""
            dgvConn.Item(4, i).Value = (NV_RAM(ind + &HC) + (CUShort(NV_RAM(ind + &HD)) << 8)) & ""
            dgvConn.Item(5, i).Value = (NV_RAM(ind + &HE) + (CUShort(NV_RAM(ind + &HF)) << 8)) & ""

            ind += &H10

        Next
        dgvConn.Enabled = True


        '
        'LAN
        '
        ind = &H80
        For i As Integer = 0 To 4
            dgvLAN.Item(1, i).ReadOnly = False
            dgvLAN.Item(1, i).Value = NV_RAM(ind + 0) & "." & NV_RAM(ind + 1) & "." & NV_RAM(ind + 2) & "." & NV_RAM(ind + 3)
            ind += 4
        Next

        dgvLAN.Item(0, 0).Value = "IP Address"
        dgvLAN.Item(0, 1).Value = "Subnet Mask"
        dgvLAN.Item(0, 2).Value = "Default Gateway"
        dgvLAN.Item(0, 3).Value = "Primary DNS"
        dgvLAN.Item(0, 4).Value = "Secondary DNS"

        dgvLAN.Enabled = True


        '
        'Name
        '
        str = ""
        ind = &HA0
        ' The name is read from 0xA0 up to the first zero byte, stopping before 0xB0, so at most
        ' 16 characters are shown.
        While NV_RAM(ind) <> &H0
            str &= Chr(NV_RAM(ind))
            ind += 1
            If ind >= &HB0 Then
                Exit While
            End If
        End While

        tbName.Text = str
        tbName.Enabled = True
        tbName.ReadOnly = True

        '   Remote Connect 
        '
        If (NV_RAM(&H34) And &H4) <> 0 Then
            chbCAN.CheckState = CheckState.Checked
        Else
            chbCAN.CheckState = CheckState.Unchecked
        End If
        chbCAN.Enabled = True


        '
        '   Remote Server
        '
        ind = &H78
        ' + binds tighter than &, so the two port bytes are summed into one number before being
        ' appended after ":".
        tbCAN.Text = NV_RAM(ind + 0) & "." & NV_RAM(ind + 1) & "." & NV_RAM(ind + 2) & "." & NV_RAM(ind + 3) & ":" & NV_RAM(ind + 4) + (CUShort(NV_RAM(ind + 5)) << 8)
        tbCAN.Enabled = True

        Dim _fgm = New modFS_HV_RAM.FS_GPRS_MAX(0)
        Dim Size As Integer = Marshal.SizeOf(_fgm)
        Dim Temp As IntPtr = Marshal.AllocHGlobal(Size)
        ' The GPS fields come from marshalling an FS_GPRS_MAX copied out of NV_RAM at
        ' NV_ADR_STRUCT_GPRS.
        Marshal.Copy(NV_RAM, NV_ADR_STRUCT_GPRS, Temp, Size)
        _fgm = DirectCast(Marshal.PtrToStructure(Temp, GetType(modFS_HV_RAM.FS_GPRS_MAX)), modFS_HV_RAM.FS_GPRS_MAX)
        Marshal.FreeHGlobal(Temp)


        tbGPS.Text = modMCS51.byteHEX(_fgm.GPS.UTC(0)) & "." & modMCS51.byteHEX(_fgm.GPS.UTC(1)) & "." & modMCS51.byteHEX(_fgm.GPS.UTC(2)) & " ▪ "
        tbGPS.Text += modMCS51.byteHEX(_fgm.GPS.UTC(3)) & ":" & modMCS51.byteHEX(_fgm.GPS.UTC(4)) & ":" & modMCS51.byteHEX(_fgm.GPS.UTC(5)) & " ▪ "
        ' Bits 7 and 6 of PosQualSat choose the S/N and W/E hemisphere letters. The low four bits
        ' give the satellite count.
        tbGPS.Text += CStr(_fgm.GPS.Latitude) & "," & IIf((_fgm.GPS.PosQualSat And 128) <> 0, "S,", "N,") & CStr(_fgm.GPS.Longitude) & "," & IIf((_fgm.GPS.PosQualSat And 64) <> 0, "W,", "E ▪ ") & CStr(_fgm.GPS.Speed) & "km/h ▪ " & CStr(_fgm.GPS.Vector) & "° ▪ " & CStr(_fgm.GPS.PosQualSat And &HF) & "SAT"

        ' The GPS context menu is created once and reused on later redraws.
        If tbGPS.ContextMenuStrip Is Nothing Then
            Dim _cts As New ContextMenuStrip
            _cts.Items().Add("View ... ", Nothing, AddressOf chlbFiles_ViewPosition)

            tbGPS.ContextMenuStrip = _cts
        End If

        ' Enabling Refresh opens the edit gate used by the change handlers. Update starts disabled
        ' because the view now matches NV_RAM exactly.
        ctsMain.Items("tsmiRefresh").Enabled = True
        ctsMain.Items("tsmiUpdate").Enabled = False
    End Sub

    Private Sub NV_RAM_Hide()
        ' The gate is closed first, so the Nothing values written below only recolour cells and
        ' never reach NV_RAM.
        ctsMain.Items("tsmiRefresh").Enabled = False
        ctsMain.Items("tsmiUpdate").Enabled = False
        Dim ind As Integer
        '
        '   GSM
        '
        ind = &H100
        For i As Integer = 0 To 3
            dgvGSM.Item(0, i).Value = Nothing

            ind += 4
            dgvGSM.Item(1, i).Value = Nothing

            ind += 12
            dgvGSM.Item(2, i).Value = Nothing

            ind += 16

        Next
        dgvGSM.Enabled = False


        '
        'CONN
        '

        ind = &HC0
        For i As Integer = 0 To 3
            dgvConn.Item(0, i).Value = Nothing
            dgvConn.Item(1, i).Value = Nothing
            dgvConn.Item(2, i).Value = Nothing
            dgvConn.Item(3, i).Value = Nothing
            dgvConn.Item(4, i).Value = Nothing
            dgvConn.Item(5, i).Value = Nothing
            ind += &H10

        Next
        dgvConn.Enabled = False


        '
        'LAN
        '
        ind = &H80
        For i As Integer = 0 To 4
            dgvLAN.Item(0, i).Value = Nothing
            dgvLAN.Item(1, i).Value = Nothing
            ind += 4
        Next
        dgvLAN.Enabled = False

        '
        'Name
        '

        tbName.Text = Nothing
        tbName.Enabled = False
        tbName.ReadOnly = True
        tbName.BackColor = BACK_COLOR_DISABLE
        '
        '   Remote Server
        '
        tbCAN.Text = Nothing
        tbCAN.Enabled = False

        '
        '   Remote Connect
        '
        chbCAN.CheckState = CheckState.Indeterminate

        chbCAN.Enabled = False

    End Sub

    ''' <summary>
    ''' Reads at most len bytes from offset n, stopping at a zero byte or the end of NV_RAM. A field
    ''' that begins with zero gives "".
    ''' </summary>
    Friend Function nv_to_str(ByVal n As Integer, ByVal len As Integer) As String
        Dim _str As String = ""
        Dim _end As Integer = n + len
        While n < _end AndAlso n <= UBound(NV_RAM) AndAlso NV_RAM(n) <> &H0
            _str &= Chr(NV_RAM(n))
            n += 1
        End While

        Return _str
    End Function

#End Region

    Private Sub gbFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbFiles.DoubleClick
        ' Copies the first 15 characters of the caption. Shorter captions, such as the 8-character
        ' "wait ...", are ignored.
        If gbFiles.Text.Length < 15 Then Exit Sub
        Clipboard.SetText(Mid(gbFiles.Text, 1, 15))
    End Sub

    Private Sub lvNNDs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvNNDs.SelectedIndexChanged

    End Sub

End Class
