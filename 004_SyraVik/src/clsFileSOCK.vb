Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Runtime.InteropServices
''' <summary>
''' Accepts one TCP client at a time on the given port and talks to it in framed messages, each an
''' FS_HEAD followed by a payload and an FS_RS terminator. Replies are turned into events, and
''' public methods issue the file read, write, delete, directory listing, CRIS and firmware update
''' requests.
''' </summary>
Public Class clsFileSOCK
    Implements IDisposable


#Region "Events"

    Public Event eventFileSOCK_Busy(ByVal _head As FS_HEAD)
    Public Event eventFileSOCK_Error(ByVal _error As FS_ERROR, ByVal _head As FS_HEAD)
    Public Event eventFileSOCK_Disconnect(ByVal _str As String)
    Public Event eventFileSOCK_Connect(ByVal _str As String)
    Public Event eventFileSOCK_AllInfo(ByVal _str() As String)
    Public Event eventFileSOCK_HV_RAM(ByRef _ram() As Byte)
    Public Event eventFileSOCK_AllMask(ByVal _str As String)
    Public Event eventFileSOCK_MaskDir(ByRef _files() As String)
    Public Event eventFileSOCK_FileOpen(ByVal _file As String)
    Public Event eventFileSOCK_FileWrite(ByVal _file As String, _head As FS_HEAD)
    Public Event eventFileSOCK_FileRead(ByVal _file As String, ByVal _head As FS_HEAD, ByRef _data() As Byte)
    Public Event eventFileSOCK_FileClose(ByVal _file As String)
    Public Event eventFileSOCK_FileDelete(ByVal _file As String)
    Public Event eventFileSOCK_FileError(ByVal _file As String)
    Public Event eventFileSOCK_CAN_CRIS(ByRef _data() As Byte)
#End Region

    ''' <summary>
    ''' Socket of the currently accepted client; each accept replaces it and Terminate closes it.
    ''' </summary>
    Dim sock As Socket = Nothing

    ''' <summary>
    ''' Receive buffer of 5761 bytes, so four full MAX_TCP_PACKET reads (4 * 1440 = 5760) fit before
    ''' make_read has to move leftover bytes back to the start.
    ''' </summary>
    Friend rx_arr(5760) As Byte
    ''' <summary>
    ''' Offset of the next unparsed byte in rx_arr.
    ''' </summary>
    Friend rx_id As Integer = 0
    ''' <summary>
    ''' Count of unparsed bytes left from the previous read; ReadCallback adds it to the new byte
    ''' count and make_read appends the next read after them.
    ''' </summary>
    Friend rx_avaible As Integer = 0
    ''' <summary>
    ''' The bound -1 + 0.5 * 512 * 180 gives 46080 elements, indices 0 to 46079.
    ''' </summary>
    Friend tx_arr(-1 + 0.5 * 512 * 180) As Byte
    Friend tx_id As Integer = 0
    Friend tick_timer As System.Threading.Timer
    ''' <summary>
    ''' Header of the frame being handled; several handlers change it and send it back as the reply.
    ''' </summary>
    Friend head As FS_HEAD
    ''' <summary>
    ''' Number of file bytes received so far in the current read; it goes back to the peer in info
    ''' so the next chunk continues from there.
    ''' </summary>
    Friend mPos As Integer = 0
    ''' <summary>
    ''' The constructor's accept loop waits on this. A failed accept, Terminate, or a read that
    ''' finds the socket disconnected sets it so a new accept starts.
    ''' </summary>
    Public mEvent As New Threading.ManualResetEvent(False)
    Private mDisposed As Boolean = False
    ''' <summary>
    ''' Holds the four 512-byte NV pages (4 * 512 = 2048 bytes) until the last page arrives.
    ''' </summary>
    Private nv_arr(4 * 512 - 1) As Byte
    Const MAX_TCP_PACKET As Integer = 1440
    Private parent As Object
    ''' <summary>
    ''' New does not return while the loop runs: it binds on every IPv4 address, then serves one
    ''' client per accept until bDispose, mDisposed or mIsFinalized ends the loop and the listener
    ''' is closed.
    ''' </summary>
    Public Sub New(ByVal _parent As Object, _port As Integer)
        Me.parent = _parent
        AddHandler evCAN.evDispose, AddressOf evDispose

        parent.AddEvents(Me)

        Dim serverEndPoint As New IPEndPoint(IPAddress.Any, _port)
        Dim listener As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        listener.Bind(serverEndPoint)
        listener.Listen(10)

        listener.DontFragment = True
        listener.NoDelay = True


        ' Each pass starts one asynchronous accept and blocks until mEvent signals that this
        ' connection is over or the accept failed.
        Do Until bDispose Or mDisposed

            mEvent.Reset()
            listener.BeginAccept(AddressOf AcceptCallback, listener)
            mEvent.WaitOne()
            ' Waits two seconds after a connection ends before accepting the next one.
            System.Threading.Thread.Sleep(2000)
            If Me.mIsFinalized Then Exit Do
        Loop
        Try
            listener.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AcceptCallback(ar As IAsyncResult)

        Dim listener As Socket = CType(ar.AsyncState, Socket)
        ' A new connection starts with an empty buffer, so leftovers from the previous client are
        ' never parsed.
        rx_id = 0
        rx_avaible = 0
        Try
            sock = listener.EndAccept(ar)
            ' The first read fills rx_arr from offset 0; every later read is started at make_read
            ' in ReadCallback.
            sock.BeginReceive(rx_arr, 0, MAX_TCP_PACKET, SocketFlags.None, New AsyncCallback(AddressOf ReadCallback), sock)
            Try
                If tick_timer IsNot Nothing Then
                    tick_timer.Dispose()
                    tick_timer = Nothing
                End If
            Catch ex As Exception

            End Try

            ' Any old keep-alive timer is disposed before this one is created. The new one fires
            ' OnTimer10SEC every 10 seconds, and each successful send pushes it back.
            Dim timerDelegate As System.Threading.TimerCallback = New System.Threading.TimerCallback(AddressOf OnTimer10SEC)
            tick_timer = New System.Threading.Timer(timerDelegate, Nothing, 10000, 10000)
        Catch ex As Exception
            ' A failed accept releases the constructor loop so it can retry after its pause.
            mEvent.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Sets mDisposed first so that ReadCallback and Send_FS_Mess stop at once, then drops the
    ''' connection.
    ''' </summary>
    Private Sub evDispose()
        Try
            Me.mDisposed = True
            Terminate(False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Parses as many whole frames as the buffer holds, dispatches each by head.comm, and ends by
    ''' starting the next read. Incomplete data stays in rx_arr and is counted in rx_avaible for the
    ''' next call. A read of zero bytes means the peer closed the connection.
    ''' </summary>
    Private Sub ReadCallback(ar As IAsyncResult)
        Dim bytes As Integer
        If Not mDisposed Then
            Try
                Dim bytesRead As Integer = sock.EndReceive(ar)
                If bytesRead = 0 Then
                    Terminate()
                    Exit Sub
                End If
                ' New bytes sit directly after the leftover bytes, so the total unparsed count is
                ' their sum.
                bytesRead += rx_avaible
                Do


                    If bDispose Or Me.mIsFinalized Then Exit Sub
                    If bytesRead < FS_HEAD_LEN Then GoTo make_read
                    ' Skips bytes until one equals FS_RS, which setHead always puts in pd, the
                    ' first header byte.
                    While bytesRead > 0 AndAlso rx_arr(rx_id) <> FS_RS
                        bytesRead -= 1

                        rx_id += 1
                        If rx_id >= UBound(rx_arr) Then
                            rx_id = 0
                            GoTo make_read
                        End If
                    End While
                    ' Two FS_RS bytes in a row are a terminator followed by padding, not a header
                    ' start, so one is dropped and the scan repeats.
                    If rx_arr(rx_id + 1) = FS_RS Then
                        bytesRead -= 1
                        rx_id += 1
                        Continue Do
                    End If
                    If bytesRead < FS_HEAD_LEN Then GoTo make_read
                    Dim ptrToNewData As IntPtr
                    ' Copies the raw header bytes through unmanaged memory so Marshal can lay them
                    ' out as an FS_HEAD structure.
                    ptrToNewData = Marshal.AllocHGlobal(FS_HEAD_LEN)

                    Marshal.Copy(rx_arr, rx_id, ptrToNewData, FS_HEAD_LEN)
                    head = CType(Marshal.PtrToStructure(ptrToNewData, GetType(FS_HEAD)), FS_HEAD)
                    Marshal.FreeHGlobal(ptrToNewData)
                    bytesRead -= FS_HEAD_LEN
                    rx_id += FS_HEAD_LEN
                    ' The payload plus its one terminator byte must already be in the buffer. If
                    ' not, the offset rewinds to the header start so the whole frame is parsed
                    ' again after more data arrives.
                    If bytesRead < head.len + 1 Then
                        bytesRead += FS_HEAD_LEN
                        rx_id -= FS_HEAD_LEN
                        GoTo make_read
                    End If
                    bytes = head.len
                    ' A frame is handled only if the byte after the payload is FS_RS. In either
                    ' case next_message skips len + 1 bytes.
                    If rx_arr(rx_id + head.len) = FS_RS Then
                        If head.mask And FS_MASK.ERROR_ Then
                            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_ANSWER, head)
                        Else
                            ' The BUSY flag gets no separate handling; the command is still
                            ' dispatched below.
                            If head.mask And FS_MASK.BUSY Then
                            End If

                            bytes = head.len
                            Select Case head.comm
                                ' A CONNECT reply carries the peer's name and starts the handshake
                                ' chain: INFO_ALL, then NV pages 0 to 3, then ALL_FILE_MASK. Each
                                ' reply requests the next step.
                                Case FS_COMM.CONNECT
                                    mFAZA = FS_FAZA.CONNECT_OK
                                    Me.Name = ASCIIEncoding.ASCII.GetString(rx_arr, rx_id, bytes)
                                    RaiseEvent eventFileSOCK_Connect(Name)
                                    head = setHead(0, FS_COMM.INFO_ALL, FS_MASK.REQUEST, 0, 0)
                                    Send_FS_Mess(head)
                                Case FS_COMM.INFO_ALL
                                    ' INFO_ALL needs 24 bytes: a name of up to 16 bytes ending at
                                    ' the first zero, then two 4-character ASCII fields at offsets
                                    ' 16 and 20.
                                    If bytes < 24 Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_DATA_LEN, head)
                                        GoTo next_message
                                    End If
                                    Dim _str(2) As String
                                    Dim ind As Integer
                                    ind = rx_id
                                    Do Until ind >= rx_id + 16 OrElse rx_arr(ind) = 0
                                        _str(0) &= Chr(rx_arr(ind))
                                        ind += 1
                                    Loop
                                    _str(1) = ASCIIEncoding.ASCII.GetString(rx_arr, rx_id + 16, 4)
                                    _str(2) = ASCIIEncoding.ASCII.GetString(rx_arr, rx_id + 20, 4)
                                    RaiseEvent eventFileSOCK_AllInfo(_str)
                                    head = setHead(0, FS_COMM.FS_COMM_NV_PAGE0, FS_MASK.REQUEST, 0, 0)
                                    Send_FS_Mess(head)
                                Case FS_COMM.FS_COMM_NV_PAGE0, FS_COMM.FS_COMM_NV_PAGE1, FS_COMM.FS_COMM_NV_PAGE2, FS_COMM.FS_COMM_NV_PAGE3
                                    If bytes < 512 Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_DATA_LEN, head)
                                        GoTo next_message
                                    End If
                                    ' Each page is copied into slot (comm - 8) * 512, and the next
                                    ' page is requested with comm + 1. The four pages fill the
                                    ' four slots in order only if PAGE0 to PAGE3 have consecutive
                                    ' values starting at 8.
                                    Array.Copy(rx_arr, rx_id, nv_arr, CByte(head.comm - 8) * 512, 512)
                                    If head.comm = FS_COMM.FS_COMM_NV_PAGE3 Then
                                        RaiseEvent eventFileSOCK_HV_RAM(nv_arr)
                                        head = setHead(0, FS_COMM.ALL_FILE_MASK, FS_MASK.REQUEST, 0, 0)
                                    Else
                                        head = setHead(0, CByte(head.comm + 1), FS_MASK.REQUEST, 0, 0)
                                    End If
                                    Send_FS_Mess(head)
                                Case FS_COMM.ALL_FILE_MASK
                                    ' The last payload byte is left out of the mask string; a
                                    ' zero-length payload gives an empty string.
                                    Dim str As String = ASCIIEncoding.ASCII.GetString(rx_arr, rx_id, Math.Max(bytes - 1, 0))
                                    RaiseEvent eventFileSOCK_AllMask(str)
                                Case FS_COMM.DIR_FILE_MASK
                                    ' head.info is the entry count, and the payload holds count
                                    ' 32-bit ids followed by count 32-bit values, so it needs
                                    ' count * 8 bytes. For example, info = 2 needs 16 bytes: ids
                                    ' at offsets 0 and 4, values at offsets 8 and 12.
                                    If head.info > (bytesRead - 1) \ 2 OrElse CLng(head.info) * 8 > bytes Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_DATA_LEN, head)
                                        GoTo next_message
                                    End If
                                    If head.info = 0 Then
                                        RaiseEvent eventFileSOCK_MaskDir(Nothing)
                                    Else
                                        Dim files(head.info - 1) As String
                                        Dim id1 As Integer = rx_id
                                        Dim id2 As Integer = rx_id + head.info * 4S
                                        For n As Integer = 0 To head.info - 1
                                            ' Each entry is the id as 8 hex digits (0x1A becomes
                                            ' 0000001A), then the last four characters of the mask
                                            ' saved by DirMask, a tab, and the value in decimal.
                                            files(n) = Right("0000000" & Hex(BitConverter.ToInt32(rx_arr, id1)), 8) & Right(Mask, 4) & vbTab & BitConverter.ToInt32(rx_arr, id2)
                                            id1 += 4
                                            id2 += 4
                                        Next
                                        ' Sorting and then reversing hands the list to the handler
                                        ' in descending order.
                                        Array.Sort(files)
                                        Array.Reverse(files)
                                        RaiseEvent eventFileSOCK_MaskDir(files)
                                    End If
                                Case FS_COMM.READ_FILE
                                    ' The first reply after StartFileRead raises FileOpen and
                                    ' moves the phase to READ; later replies are accepted only
                                    ' while the phase is READ.
                                    Select Case FAZA
                                        Case FS_FAZA.OPEN
                                            RaiseEvent eventFileSOCK_FileOpen(File)
                                            mFAZA = FS_FAZA.READ
                                        Case FS_FAZA.READ
                                        Case Else
                                            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
                                            GoTo next_message
                                    End Select
                                    If File = "" Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FILE, head)
                                        GoTo next_message
                                    End If
                                    If head.mask = FS_MASK.ERROR_ Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FILE, head)

                                    Else
                                        ' Each OK chunk is folded into the running CRC, raised to
                                        ' the handler, and added to mPos. An empty chunk only
                                        ' produces the continue request below.
                                        If head.len > 0 AndAlso head.mask = FS_MASK.OK Then
                                            Dim data(head.len - 1) As Byte
                                            Array.Copy(rx_arr, rx_id, data, 0, head.len)

                                            mCRC32 = CalculateCRC32(data, mCRC32, 0)

                                            RaiseEvent eventFileSOCK_FileRead(File, head, data)
                                            mPos += head.len
                                        End If

                                        ' The header goes back with info set to the received byte
                                        ' count; Send_FS_Mess resets len to 0 because no data is
                                        ' attached.
                                        head.info = mPos
                                        head.mask = 3 'FS_DATA_CONTINUE
                                        Send_FS_Mess(head)
                                    End If
                                Case FS_COMM.WRITE_FILE
                                    Select Case FAZA
                                        Case FS_FAZA.OPEN
                                            RaiseEvent eventFileSOCK_FileOpen(File)
                                            mFAZA = FS_FAZA.WRITE
                                        Case FS_FAZA.WRITE
                                        Case Else
                                            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
                                            GoTo next_message
                                    End Select
                                    If File = "" Then
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FILE, head)
                                        GoTo next_message
                                    Else
                                        ' The peer acknowledges a write with a zero-length OK
                                        ' frame. The handler gets the header with mask 3 and is
                                        ' expected to send the next block through
                                        ' ContinueFileWrite.
                                        If head.len = 0 AndAlso head.mask = FS_MASK.OK Then
                                            head.mask = 3 'FS_DATA_CONTINUE
                                            RaiseEvent eventFileSOCK_FileWrite(File, head)
                                        Else
                                            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_HEADER, head)
                                            GoTo next_message
                                        End If
                                    End If

                                Case FS_COMM.CRC
                                    ' CRC ends a read or write: FileClose is raised and the peer's
                                    ' CRC in info is compared with the one built from every chunk
                                    ' read or sent.
                                    If (FAZA = FS_FAZA.READ) Or (FAZA = FS_FAZA.WRITE) Then
                                        RaiseEvent eventFileSOCK_FileClose(File)
                                        If mFile = "" Then
                                            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FILE, head)
                                            GoTo not_connected
                                        Else
                                            If mCRC32 <> head.info Then
                                                RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_CRC, head)
                                            End If
                                        End If
                                    Else
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
                                    End If
                                    ' Whatever the outcome, the transfer is cleared so the Start
                                    ' methods and FileDelete, which require CONNECT_OK, work
                                    ' again.
                                    mFile = ""
                                    mFAZA = FS_FAZA.CONNECT_OK
                                Case FS_COMM.DELETE_FILE
                                    If FAZA = FS_FAZA.DELETE Then

                                        Select Case head.mask
                                            Case FS_MASK.ERROR_
                                                RaiseEvent eventFileSOCK_FileError(File)
                                            Case FS_MASK.OK
                                                RaiseEvent eventFileSOCK_FileDelete(File)
                                            ' A busy peer gets the same delete request again; the
                                            ' phase is set back first because FileDelete refuses
                                            ' to send unless the phase is CONNECT_OK.
                                            Case FS_MASK.BUSY
                                                mFAZA = FS_FAZA.CONNECT_OK
                                                FileDelete(File)
                                                GoTo next_message
                                            Case Else
                                        End Select
                                        If sock.Connected = False Then GoTo not_connected
                                        mFAZA = FS_FAZA.CONNECT_OK
                                    Else
                                        RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
                                    End If
                                ' A soft firmware update reply needs no action, while DISCONNECT
                                ' and a forced update both drop the connection.
                                Case FS_COMM.FS_COMM_FW_UPDATE_SOFT
                                Case FS_COMM.DISCONNECT, FS_COMM.FS_COMM_FW_UPDATE_FORCE
not_connected:
                                    mFAZA = FS_FAZA.DISCONNECTING
                                    Terminate()

                                    Exit Sub

                                ' The payload is copied into a new array so the handler never sees
                                ' rx_arr; an empty payload is raised as Nothing.
                                Case FS_COMM.FS_COMM_CAN_CRIS_REQUEST
                                    If head.len > 0 Then
                                        Dim data(head.len - 1) As Byte
                                        Array.Copy(rx_arr, rx_id, data, 0, head.len)
                                        RaiseEvent eventFileSOCK_CAN_CRIS(data)
                                    Else
                                        RaiseEvent eventFileSOCK_CAN_CRIS(Nothing)
                                    End If
                                Case FS_COMM.FS_COMM_NULL
                                Case Else
                                    'error unknow message
                                    RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_UNKNOWN_COMMAND, head)
                            End Select
                        End If
                    End If
next_message:
                    ' Moves past the payload and its terminator. The loop stops when at most one
                    ' byte is left, because no header fits in that.
                    bytesRead -= (bytes + 1)
                    rx_id += (bytes + 1)
                    If bytesRead <= 1 Then Exit Do
                Loop
                ' A single leftover FS_RS is the padding byte that makes every frame an even
                ' length, so it is consumed.
                If bytesRead = 1 AndAlso rx_arr(rx_id) = FS_RS Then
                    bytesRead -= 1
                    rx_id += 1
                End If

make_read:


                Try
                    If sock.Connected Then
                        ' With nothing left over, the next read can start at the beginning of the
                        ' buffer.
                        If bytesRead <= 0 Then
                            rx_id = 0
                            bytesRead = 0
                        End If
                        ' If the leftover bytes plus a full 1440-byte read could run past the end,
                        ' they are moved to offset 0. For example, rx_id = 4000 with 400 bytes
                        ' left gives 4400 ≥ 5760 - 1440 = 4320, so those 400 bytes move to the
                        ' front.
                        If rx_id + bytesRead >= UBound(rx_arr) - MAX_TCP_PACKET Then
                            Array.Copy(rx_arr, rx_id, rx_arr, 0, bytesRead)
                            rx_id = 0
                        End If
                        rx_avaible = bytesRead

                        ' The next read lands right after the leftover bytes, so the two together
                        ' form one continuous stream.
                        sock.BeginReceive(rx_arr, rx_id + bytesRead, MAX_TCP_PACKET, SocketFlags.None, New AsyncCallback(AddressOf ReadCallback), sock)
                    Else
                        ' A closed socket releases the constructor loop instead of starting
                        ' another read.
                        mEvent.Set()
                    End If
                Catch ex As Exception
                    Terminate()
                End Try
            Catch ex As Exception
                Terminate()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds one frame: ten header bytes (pd, pc, comm, mask, info little-endian, len low and
    ''' high), the data, and an FS_RS terminator, padded with a second FS_RS when the total would be
    ''' odd. A failed send drops the connection.
    ''' </summary>
    Public Sub Send_FS_Mess(head As FS_HEAD, Optional ByRef data() As Byte = Nothing)


        If mDisposed Then Exit Sub
        If Not sock.Connected Then
            Exit Sub
        End If
        If Me.mIsFinalized Then Exit Sub
        Try
            Dim n As Integer = 11
            ' The len field always comes from the data actually attached, so any len already in
            ' the header is overwritten.
            If data Is Nothing Then head.len = 0 Else head.len = UBound(data) + 1
            n += head.len
            ' The array is n + 1 bytes when n is odd and n bytes when n is even. For example, no
            ' data gives n = 11, so 12 bytes with FS_RS at 10 and 11; one data byte gives n = 12,
            ' so 12 bytes with FS_RS at 11.
            Dim bytes(If(n And 1, n, n - 1)) As Byte
            bytes(0) = head.pd
            bytes(1) = head.pc
            bytes(2) = CByte(head.comm)
            bytes(3) = CByte(head.mask)
            bytes(4) = CByte(head.info And 255)
            bytes(5) = CByte((head.info >> 8) And 255)
            bytes(6) = CByte((head.info >> 16) And 255)
            bytes(7) = CByte((head.info >> 24) And 255)
            bytes(8) = Lbyte(head.len)
            bytes(9) = HByte(head.len)
            If head.len Then Array.Copy(data, 0, bytes, FS_HEAD_LEN, head.len)
            bytes(n - 1) = FS_RS
            If n And 1 Then
                bytes(n) = FS_RS
                n += 1
            End If
            Dim sockError As SocketError
            sock.Send(bytes, 0, n, SocketFlags.None, sockError)
            If sockError <> SocketError.Success Then
                Terminate()
                Exit Sub
            End If
            ' Any successful send counts as activity, so the keep-alive timer restarts its
            ' 10-second wait.
            tick_timer.Change(10000, 10000)
        Catch ex As Exception
            Terminate()
        End Try

    End Sub
    ''' <summary>
    ''' Disposes the object and returns the default byte value.
    ''' </summary>
    Public Function Shutdown() As Byte
        Dispose()
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    'Dispose(disposing As Boolean) executes in two distinct scenarios.
    'If disposing equals true, the method has been called directly
    'or indirectly by a user's code. Managed and unmanaged resources
    'can be disposed.
    'If disposing equals false, the method has been called by the 
    'runtime from inside the finalizer and you should not reference 
    'other objects. Only unmanaged resources can be disposed.

    Protected disposed As Boolean = False
    ''' <summary>
    ''' The disposed flag is set before any cleanup. That way the Dispose call made by the
    ''' IsFinalized setter finds it set and returns at once, and the cleanup runs only once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        'Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' Note disposing has been done.
            disposed = True

            'If disposing equals true, dispose all managed
            'and unmanaged resources.



            If disposing Then
                ' Setting IsFinalized stops the constructor loop, ReadCallback and Send_FS_Mess.
                IsFinalized = True
                'Dispose managed resources.
                Try
                    RemoveHandler evCAN.evDispose, AddressOf evDispose
                    If parent IsNot Nothing Then parent.RemoveEvents(Me)
                    Terminate()
                Catch ex As Exception

                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends DISCONNECT and marks the phase as DISCONNECTING; the connection is closed when the
    ''' peer's DISCONNECT reply reaches ReadCallback.
    ''' </summary>
    Public Sub Disconnect()
        If Not sock.Connected Then Exit Sub
        Dim head As FS_HEAD = setHead(0, FS_COMM.DISCONNECT, FS_MASK.REQUEST, 0, 0)
        mFAZA = FS_FAZA.DISCONNECTING
        Send_FS_Mess(head)
    End Sub
    ''' <summary>
    ''' Raises Disconnect, stops the keep-alive timer, shuts down and closes the socket, and always
    ''' sets mEvent so the constructor loop can accept the next client.
    ''' </summary>
    Public Sub Terminate(Optional _continue As Boolean = False)
        RaiseEvent eventFileSOCK_Disconnect(mName)

        Try
            If tick_timer IsNot Nothing Then
                tick_timer.Dispose()
                tick_timer = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If sock.Connected Then sock.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
        Finally
            If sock IsNot Nothing Then sock.Close()
            mEvent.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Every 10 seconds, sends an OK frame as a keep-alive, but only while the link is idle in
    ''' CONNECT_OK, so it never interleaves with a transfer. Once disposal starts or the socket has
    ''' closed, the timer disposes itself.
    ''' </summary>
    Private Sub OnTimer10SEC(State As Object)
        If bDispose Then GoTo destroy_me
        Try
            If sock.Connected Then
                If FAZA = FS_FAZA.CONNECT_OK Then
                    Dim head As FS_HEAD = setHead(0, FS_COMM.OK, FS_MASK.OK, 0, 0)
                    Send_FS_Mess(head)
                End If
            Else
                GoTo destroy_me
            End If
        Catch ex As Exception
        End Try
        Exit Sub
destroy_me:
        Try
            If tick_timer IsNot Nothing Then
                tick_timer.Dispose()
                tick_timer = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sends the CRIS value in the header's info field; the answer comes back through
    ''' eventFileSOCK_CAN_CRIS.
    ''' </summary>
    Public Sub RequestCRIS(ByVal cris As Byte)
        If sock.Connected Then
            Dim head As FS_HEAD = setHead(0, FS_COMM.FS_COMM_CAN_CRIS_REQUEST, FS_MASK.REQUEST, cris, 0)
            Send_FS_Mess(head)
        End If
    End Sub

    ''' <summary>
    ''' The mask is sent as ASCII and also kept, because its last four characters are added to every
    ''' entry of the DIR_FILE_MASK reply.
    ''' </summary>
    Public Sub DirMask(ByVal dir_mask As String)
        If sock.Connected Then
            Dim head As FS_HEAD = setHead(0, FS_COMM.DIR_FILE_MASK, FS_MASK.REQUEST, 0, 0)
            Dim data() As Byte = ASCIIEncoding.ASCII.GetBytes(dir_mask)

            mFile = File
            mDirMask = dir_mask
            Send_FS_Mess(head, data)
        End If
    End Sub
    ''' <summary>
    ''' Like StartFileRead and StartFileWrite, this returns 0 after sending and -1 with an
    ''' FS_ERR_FAZA event when another operation is in progress.
    ''' </summary>
    Public Function FileDelete(ByVal file As String) As Integer
        Dim head As FS_HEAD = setHead(0, FS_COMM.DELETE_FILE, FS_MASK.REQUEST, 0, 0)
        Dim data() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(file)

        If FAZA = FS_FAZA.CONNECT_OK Then
            mFAZA = FS_FAZA.DELETE
            Send_FS_Mess(head, data)
            Return 0
        Else
            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Resets the position and CRC and sends the file name; the chunks then arrive through the
    ''' READ_FILE handler until the peer sends CRC.
    ''' </summary>
    Public Function StartFileRead(ByVal file As String) As Integer
        mPos = 0
        Dim head As FS_HEAD = setHead(0, FS_COMM.READ_FILE, FS_MASK.REQUEST, mPos, 0)
        Dim data() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(file)

        If FAZA = FS_FAZA.CONNECT_OK Then
            mFile = file
            mFAZA = FS_FAZA.OPEN
            mCRC32 = 0
            Send_FS_Mess(head, data)
            Return 0
        Else
            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Sends the file name; once the peer acknowledges, the handler is asked for data and the
    ''' transfer ends with the peer's CRC frame.
    ''' </summary>
    Public Function StartFileWrite(ByVal file As String) As Integer
        Dim head As FS_HEAD = setHead(0, FS_COMM.WRITE_FILE, FS_MASK.REQUEST, 0, 0)
        Dim data() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(file)

        If FAZA = FS_FAZA.CONNECT_OK Then
            mFile = file
            mFAZA = FS_FAZA.OPEN
            mCRC32 = 0
            Send_FS_Mess(head, data)
            Return 0
        Else
            RaiseEvent eventFileSOCK_Error(FS_ERROR.FS_ERR_FAZA, head)
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Each block is added to the running CRC before sending, so the CRC check in ReadCallback
    ''' covers exactly the bytes written.
    ''' </summary>
    Public Sub ContinueFileWrite(ByVal head As FS_HEAD, ByRef data() As Byte)
        mCRC32 = CalculateCRC32(data, mCRC32, 0)
        Send_FS_Mess(head, data)
    End Sub
    ''' <summary>
    ''' The reply decides what happens: a forced update closes the connection, a soft one is
    ''' ignored.
    ''' </summary>
    Public Sub FirmWareUpdate(ByVal force As Boolean)
        Dim comm As FS_COMM
        If force Then
            comm = FS_COMM.FS_COMM_FW_UPDATE_FORCE
        Else
            comm = FS_COMM.FS_COMM_FW_UPDATE_SOFT
        End If
        Dim head As FS_HEAD = setHead(0, comm, FS_MASK.REQUEST, 0, 0)
        Send_FS_Mess(head)
    End Sub
    ''' <summary>
    ''' Every header gets FS_RS in pd, which is the byte ReadCallback looks for to find the start of
    ''' a frame.
    ''' </summary>
    Public Function setHead(ByVal pc As Byte, ByVal comm As FS_COMM, ByVal mask As FS_MASK, ByVal info As UInt32, ByVal len As UInt16) As FS_HEAD
        Dim head As FS_HEAD
        head.pd = FS_RS
        head.pc = pc
        head.comm = comm
        head.mask = mask
        head.info = info
        head.len = len
        Return head
    End Function
    Private mName As String
    Private mDirMask As String
    Private mFile As String
    Private mCRC32 As UInt32

    ''' <summary>
    ''' Phase of the current operation; it decides which replies ReadCallback accepts and which
    ''' requests the public methods may send.
    ''' </summary>
    Private mFAZA As FS_FAZA
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    ''' <summary>
    ''' Directory mask last passed to DirMask.
    ''' </summary>
    Public Property Mask() As String
        Get
            Return mDirMask
        End Get
        Set(ByVal Value As String)
            mDirMask = Value
        End Set
    End Property

    Public Property File() As String
        Get
            Return mFile
        End Get
        Set(ByVal Value As String)
            mFile = Value
        End Set
    End Property

    Public ReadOnly Property CRC32() As UInt32
        Get
            Return mCRC32
        End Get
    End Property

    Public ReadOnly Property FAZA() As FS_FAZA
        Get
            Return mFAZA
        End Get
    End Property
    Protected mIsFinalized As Boolean = False

    ''' <summary>
    ''' Works as a one-way latch: the first set to True disposes the object, and later sets have no
    ''' effect.
    ''' </summary>
    Public Property IsFinalized() As Boolean
        Get
            Return Me.mIsFinalized
        End Get
        Set(ByVal value As Boolean)
            If Not mIsFinalized Then
                mIsFinalized = value
                If mIsFinalized Then Me.Dispose()
            End If
        End Set
    End Property


End Class
