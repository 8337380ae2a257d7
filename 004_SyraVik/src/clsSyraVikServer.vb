Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.Encoding
Imports System.BitConverter


Public Class clsSyraVikServer
    Const COMM_SOCK_CAN_REMOTE = 9
    ''' <summary>
    ''' Value in the high nibble of byte 3 that marks a 16-byte record as a gateway status answer
    ''' instead of a CAN frame; ReadCallback branches on it and SendCanMsg never writes it for
    ''' normal frames.
    ''' </summary>
    Const COMM_SOCK_CAN_ANSWER = 10
    Shared mDisconnect As Boolean = False
    ''' <summary>
    ''' Listen blocks on this event after each BeginAccept, and every path that ends a connection
    ''' sets it: zero-byte read, receive or send error, reconnect, dispose, full transmit buffer.
    ''' Setting it lets Listen dispose the listener and bind a new one.
    ''' </summary>
    Shared mEvConnect As New ManualResetEvent(False)
    ''' <summary>
    ''' The single connection state that the receive, transmit and property code all share, so only
    ''' one gateway client is served at a time; each accept replaces its socket.
    ''' </summary>
    Shared mSC As New sockCAN
    Shared mDisposed As Boolean = False
    Shared tx_free As Integer = 300
    ''' <summary>
    ''' Two-byte acknowledgement sent only when a receive has been parsed down to zero leftover
    ''' bytes.
    ''' </summary>
    Shared receipt_arr As Byte() = New Byte() {&HFF, &HFF}

    ''' <summary>
    ''' Waits for hwCAN to exist, then hooks SendCanMsg to its send event, so outgoing frames from
    ''' the rest of the program land in the shared transmit buffer.
    ''' </summary>
    Public Sub New()
        Dim k As Integer = 100
        While hwCAN Is Nothing
            System.Threading.Thread.Sleep(100)
            If (k < 0) Then
                MsgBox("hwCAN connect error", MsgBoxStyle.Information)
            End If
        End While

        Try
            AddHandler hwCAN.eventCANsend, AddressOf SendCanMsg
        Catch ex As Exception
            MsgBox("hwCAN start error", MsgBoxStyle.Critical)
        End Try

        ' Dispose and reconnect requests from evCAN both end up setting mEvConnect, which unblocks
        ' Listen.
        AddHandler evCAN.evDispose, AddressOf evDispose
        AddHandler evCAN.evReconnectCAN, AddressOf evReconnectCAN
    End Sub

    ''' <summary>The accept loop; clsHwCAN runs it on its listener thread once mServer is set.</summary>
    Public Sub Listen()
        mDisconnect = False
        ' One pass per client connection: bind, accept once, wait until the connection is ended,
        ' dispose the listener, then bind again unless disposing.
        While (Not (bDispose Or mDisposed Or mDisconnect))
            ' Create a TCP/IP socket.
            Dim listener As New Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Dim lep As New IPEndPoint(IPAddress.Any, PORT_NUM_CAN_SERVER)
            ' Bind the socket to the local endpoint and listen for incoming connections.
            listener.Bind(lep)
            listener.Listen(2)
            listener.DontFragment = False
            listener.NoDelay = True
            ' Start an asynchronous socket to listen for connections.
            mEvConnect.Reset()
            ' Only one accept is started per listener; AcceptCallback gets the listener back
            ' through AsyncState to finish it.
            listener.BeginAccept(New AsyncCallback(AddressOf AcceptCallback), listener)
            ' Wait until a connection is made before continuing.
            mEvConnect.WaitOne()
            System.Threading.Thread.Sleep(200)
            Try
                ' Disposing the listener frees the port for the next pass's Bind; the accepted
                ' socket in mSC is a separate object and is not closed here.
                listener.Dispose()

            Catch ex As Exception

            End Try
        End While
    End Sub
    ''' <summary>
    ''' Drops the current client and wakes Listen to accept a new one; _id is not used.
    ''' </summary>
    Private Sub evReconnectCAN(ByVal _id As Integer)
        Try
            With mSC.socket
                If (.Connected) Then
                    .Shutdown(SocketShutdown.Both)
                End If
            End With
        Catch ex As Exception

        Finally
            ' In Finally so Listen is released even when the socket is Nothing or Shutdown throws.
            mEvConnect.Set()
        End Try
    End Sub
    Private Sub AcceptDisconnect(ByVal ar As IAsyncResult)
        mEvConnect.Set()
    End Sub
    Public Shared Sub AcceptCallback(ByVal ar As IAsyncResult)
        If (bDispose Or mDisposed) Then Exit Sub

        Dim ServerListenerSocket As System.Net.Sockets.Socket = CType(ar.AsyncState, System.Net.Sockets.Socket)
        Try
            ' The accepted socket replaces mSC.socket; all buffers and counters in mSC carry over
            ' from the previous client.
            mSC.socket = ServerListenerSocket.EndAccept(ar)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim rep As String = mSC.socket.RemoteEndPoint.ToString
        evCAN.CauseEvent_BalloonMessage(2000, "Connect client", rep, ToolTipIcon.Info)
        Try
            ' Parser offsets restart at 0 so the first record of the new client is read from the
            ' start of rx_arr.
            mSC.rx_id = 0
            mSC.rx_rest = 0
            mSC.socket.BeginReceive(mSC.rx_arr, 0, 1440, SocketFlags.None, New AsyncCallback(AddressOf ReadCallback), mSC)
            ' One-shot timer (due 1 ms, period 0); OnTimerTx re-arms itself after every run while
            ' connected, which keeps draining tx_arr.
            mSC.tx_timer = New Threading.Timer(New TimerCallback(AddressOf OnTimerTx), mSC, 1, 0)
        Catch ex As Exception
            mEvConnect.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the client, sets mDisposed so every callback returns early, and wakes Listen so its
    ''' loop sees the flag and exits.
    ''' </summary>
    Private Sub evDispose()
        Try
            With mSC.socket
                If (.Connected) Then
                    .Shutdown(SocketShutdown.Both)
                End If
                .Close()
            End With
        Catch ex As Exception

        Finally
            mDisposed = True
            mEvConnect.Set()
        End Try
    End Sub
    Private Shared Sub ReadCallback(ByVal ar As IAsyncResult)
        ' Static, so the same array and message object are reused for every record and every call.
        Static _abuff(15) As Byte
        Static _message As New clsUSB_SysTec.tCanMsgStruct
        If (mDisposed) Then
            Exit Sub
        End If
        ' Guarantees m_bData has eight slots before up to eight data bytes are copied in.
        ReDim Preserve _message.m_bData(7)
        Dim mSC As sockCAN = DirectCast(ar.AsyncState, sockCAN)
        If mSC.socket.Connected Then
            Try
                Dim bytesRead As Integer = mSC.socket.EndReceive(ar)
                ' A zero-length read means the peer closed the stream.
                If bytesRead = 0 Then
                    ' The gateway closed the link: the listener takes its next connection.
                    mSC.rx_id = 0
                    mSC.socket.Close()
                    mEvConnect.Set()
                    Exit Sub
                End If
                ' The bytes of a record split over two reads were kept at rx_id.
                bytesRead += mSC.rx_rest
                ' Parser
                While bytesRead >= 16
                    While bytesRead >= 16
                        ' Byte 0 of a record must equal CalculateCRC8_TAB(rx_arr, 0, rx_id + 1,
                        ' 15), the same call SendCanMsg uses. On a mismatch the window slides one
                        ' byte and tries again, so junk is skipped until a valid start or fewer
                        ' than 16 bytes remain. Example: 20 bytes with 3 junk bytes in front move
                        ' rx_id to 3 and bytesRead to 17, so one record is parsed and 1 byte is
                        ' left over.
                        If mSC.rx_arr(mSC.rx_id) <> CalculateCRC8_TAB(mSC.rx_arr, 0, mSC.rx_id + 1, &HF) Then
                            ' crc не совпадает
                            mSC.rx_id += 1
                            bytesRead -= 1
                        Else
                            Exit While
                        End If
                    End While
                    ' Leaves both loops with fewer than 16 bytes, which are kept as a partial
                    ' record for the next read.
                    If (bytesRead < 16) Then GoTo _END_PACK_CHK
                    Array.Copy(mSC.rx_arr, mSC.rx_id, _abuff, 0, 16)
                    ' The raw 16-byte record is raised before it is decoded.
                    evCAN.CauseEvent_evSockReceiveMsg(_abuff)

                    ' Bytes 0..3, including the CRC byte, read in machine byte order; dtx goes to
                    ' StoreResvMess and m_dwTime gets the same bits as a signed value.
                    Dim dtx As UInt32 = System.BitConverter.ToUInt32(mSC.rx_arr, mSC.rx_id + &H0)

                    _message.m_dwTime = System.BitConverter.ToInt32(mSC.rx_arr, mSC.rx_id + &H0)
                    ' Low two bits of byte 2 plus one give port 1..4, the reverse of SendCanMsg
                    ' writing (_can - 1) And 3. Example: byte 2 = &H02 gives port 3.
                    Dim cport As CAN_PORT = (mSC.rx_arr(mSC.rx_id + &H2) And &H3) + 1
                    ' High nibble of byte 3 holds either a data length, the remote marker or
                    ' COMM_SOCK_CAN_ANSWER. Values above CANDLC_8BYTES give DLC 0, so no data
                    ' bytes are copied for them.
                    Dim data_len As CAN_DLC = mSC.rx_arr(mSC.rx_id + &H3) >> 4
                    Select Case data_len
                        Case <= CAN_DLC.CANDLC_8BYTES
                            _message.m_bDLC = data_len
                        Case Else
                            _message.m_bDLC = 0
                    End Select
                    ' Bytes 4..7 hold the identifier. Bit 30 marks an extended id and becomes
                    ' m_bFF &H80, and the mask keeps 29 bits. Example: &H40000123 gives m_bFF =
                    ' &H80 and m_dwID = &H123.
                    Dim addr As UInt32 = BitConverter.ToUInt32(mSC.rx_arr, mSC.rx_id + &H4)
                    _message.m_dwID = CInt(addr)
                    If _message.m_dwID And &H40000000 Then
                        _message.m_bFF = &H80
                    Else
                        _message.m_bFF = 0
                    End If
                    _message.m_dwID = _message.m_dwID And &H1FFFFFFF
                    If _message.m_bDLC Then
                        ' Data sits in bytes 8..(7 + DLC) of the record.
                        Array.Copy(mSC.rx_arr, mSC.rx_id + 8, _message.m_bData, 0, _message.m_bDLC)
                    End If
                    Select Case data_len
                        ' Data and remote frames: a remote frame adds &H40 to m_bFF, mirroring
                        ' SendCanMsg's _FF &H40 flag. A frame is stored only when its port equals
                        ' g_can.
                        Case <= CAN_DLC.CANDLC_CAN_REMOTE
                            If (data_len = CAN_DLC.CANDLC_CAN_REMOTE) Then
                                _message.m_bFF += &H40
                            End If
                            If (g_can = cport) Then
                                evCAN.StoreResvMess(cport, _message, dtx)
                            End If

                        ' Status answer layout: byte 1 status, bytes 4..7 lost count, 8..11
                        ' balance (both assembled low byte first), 12 rx mailbox free, 13 tx
                        ' mailbox free, 14 rx errors, 15 tx errors.
                        Case COMM_SOCK_CAN_ANSWER
                            cport = (mSC.rx_arr(mSC.rx_id + &H2) And &H3) + 1
                            mSC.can_status(cport) = mSC.rx_arr(mSC.rx_id + &H1)
                            addr = CUInt(mSC.rx_arr(mSC.rx_id + &H7)) << 24
                            addr += (CUInt(mSC.rx_arr(mSC.rx_id + &H6)) << 16)
                            addr += (CUInt(mSC.rx_arr(mSC.rx_id + &H5)) << 8)
                            addr += mSC.rx_arr(mSC.rx_id + &H4)
                            mSC.mess_lost(cport) = CInt(addr)

                            addr = CUInt(mSC.rx_arr(mSC.rx_id + &HB)) << 24
                            addr += (CUInt(mSC.rx_arr(mSC.rx_id + &HA)) << 16)
                            addr += (CUInt(mSC.rx_arr(mSC.rx_id + &H9)) << 8)
                            addr += mSC.rx_arr(mSC.rx_id + &H8)
                            mSC.mess_balance(cport) = CInt(addr)

                            mSC.tx_err_count(cport) = mSC.rx_arr(mSC.rx_id + &HF)
                            mSC.rx_err_count(cport) = mSC.rx_arr(mSC.rx_id + &HE)

                            ' OnTimerTx uses this value for g_can to size each send.
                            mSC.tx_mbx_free(cport) = mSC.rx_arr(mSC.rx_id + &HD)
                            mSC.rx_mbx_free(cport) = mSC.rx_arr(mSC.rx_id + &HC)
                    End Select
                    mSC.rx_id += 16
                    bytesRead -= 16
                End While
_END_PACK_CHK:

                ' With no bytes left, parsing restarts at 0 and the acknowledgement is sent. With
                ' a partial record, rx_id stays put unless rx_id + bytesRead reaches 10080; then
                ' the partial record moves to index 0, so the next 1440-byte read always fits
                ' rx_arr (10080 + 1440 = 11520). Example: rx_id 9990 with 100 bytes left gives
                ' 10090, so those 100 bytes are moved to index 0.
                If (bytesRead = 0) Then
                    ' Буфер обработан до "0"
                    mSC.rx_id = 0
                    ' Подтверждение приема пакетов
                    If (mSC.socket.Connected) Then
                        mSC.socket.BeginSend(receipt_arr, 0, 2, 0, New AsyncCallback(AddressOf SendCallback), mSC)
                    End If
                ElseIf mSC.rx_id + bytesRead >= 10080 Then
                    ' The partial record moves to the start of the buffer.
                    Array.Copy(mSC.rx_arr, mSC.rx_id, mSC.rx_arr, 0, bytesRead)
                    mSC.rx_id = 0
                End If
                ' The next read is written right after the kept bytes, at rx_id + rx_rest, and the
                ' first line of the next call adds them back into the count.
                mSC.rx_rest = bytesRead

                mSC.rx_avaible += 1
                Try
                    If (mSC.socket.Connected) Then
                        mSC.socket.BeginReceive(mSC.rx_arr, mSC.rx_id + mSC.rx_rest, 1440, 0, New AsyncCallback(AddressOf ReadCallback), mSC)
                    Else
                        ' Socket gone: let Listen take the next connection.
                        mEvConnect.Set()
                    End If
                    mSC.mcu_busy = 0
                Catch ex As Exception
                    If (mSC.socket.Connected) Then
                        mSC.socket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
                    End If
                    mSC.socket.Close()
                    mEvConnect.Set()
                End Try
            Catch ex As Exception
                ' Any failure while parsing or ending the receive closes the client and wakes
                ' Listen.
                If (mSC.socket.Connected) Then
                    mSC.socket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
                End If
                mSC.socket.Close()
                mEvConnect.Set()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Encodes one outgoing frame as a 16-byte record appended at tx_in under the tx_arr lock;
    ''' OnTimerTx sends it later. It returns without queuing when disposed or no client is
    ''' connected.
    ''' </summary>
    Shared Sub SendCanMsg(ByVal _can As Byte,
                          ByVal _id As UInt32,
                          ByVal _FF As Byte,
                          ByVal _dlc As Byte,
                          ByRef _arr() As Byte)
        If mDisposed Then Exit Sub
        With mSC
            If (.socket IsNot Nothing) Then
                If .socket.Connected = True Then
                    Try
                        SyncLock .tx_arr
                            Dim addr As Integer
                            Dim k As Integer = 0
                            ' A DLC of 0..8 is a normal CAN frame. Larger values are command
                            ' records, such as ClientBuffFree's 12, which copy all of _arr and
                            ' place _FF and the raw _id directly.
                            If _dlc < 9 Then ' simple can
                                If _dlc > 0 Then
                                    Array.Copy(_arr, 0, .tx_arr, .tx_in + &H8, _dlc)
                                End If
                                addr = _id ' 11 bit Id
                                If _FF And &H80 Then
                                    ' Example: _id &H123 with _FF &H80 becomes &H40000123, written
                                    ' low byte first into bytes 4..7 as 23 01 00 40.
                                    addr = addr Or &H40000000 ' 29 bit Id
                                End If
                                For k = 4 To 7
                                    .tx_arr(.tx_in + k) = CByte(addr And &HFF)
                                    addr >>= 8
                                Next
                                If _FF And &H40 Then
                                    ' A remote request replaces the length with the remote marker;
                                    ' data bytes already copied stay in the record.
                                    _dlc = CAN_DLC.CANDLC_CAN_REMOTE
                                End If
                                .tx_arr(.tx_in + &H3) = _dlc << 4
                                ' Port 1..4 is stored as 0..3 in the low two bits of byte 2.
                                .tx_arr(.tx_in + &H2) = (_can - 1) And &H3
                            Else
                                If _arr.Length Then Array.Copy(_arr, 0, .tx_arr, .tx_in + &H8, _arr.Length)
                                .tx_arr(.tx_in + &H1) = _FF
                                .tx_arr(.tx_in + &H3) = _dlc << 4
                                .tx_arr(.tx_in + &H4) = _id And &HFF&
                                .tx_arr(.tx_in + &H5) = (_id >> 8) And &HFF&
                                .tx_arr(.tx_in + &H6) = (_id >> 16) And &HFF&
                                .tx_arr(.tx_in + &H7) = (_id >> 24) And &HFF&
                            End If
                            ' The CRC is written last, after every other byte of the record is
                            ' filled.
                            .tx_arr(.tx_in + &H0) = CalculateCRC8_TAB(.tx_arr, 0, .tx_in + 1, &HF)
                            .tx_in += 16
                        End SyncLock
                        mess_Tx += 1
                    Catch ex As Exception

                    Finally
                        ' 288 * 160 = 46080, the full size of tx_arr. When it is full, the sender
                        ' waits 1 s, then discards everything queued, stops the transmit timer and
                        ' wakes Listen.
                        If .tx_in >= 288 * 160 Then
                            System.Threading.Thread.Sleep(1000)
                            If .tx_in Then
                                .tx_in = 0
                                If (.tx_timer IsNot Nothing) Then
                                    .tx_timer.Dispose()
                                    .tx_timer = Nothing
                                End If
                                mEvConnect.Set()
                            End If
                        End If
                    End Try
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sends the queued bytes from tx_out up to tx_in, then re-arms a 1 ms one-shot timer while the
    ''' client is connected.
    ''' </summary>
    Private Shared Sub OnTimerTx(ByVal State As Object)
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "SyraVik Thread >>> SOCKET CAN TX TIMER"
        Dim mSC As sockCAN = CType(State, sockCAN)
        Dim ar As SocketError

        If (mDisposed) Then
            Exit Sub
        End If

        If (mSC.socket Is Nothing) Then
            Exit Sub
        End If
        If (mSC.socket.Connected = False) Then
            Exit Sub
        End If

        Dim tx_out, tx_len As Integer
        Dim rc, k, send_len As Integer

        Try
            SyncLock mSC.tx_arr
                tx_out = mSC.tx_out
                tx_len = mSC.tx_in - mSC.tx_out
                k = 0
                While tx_len > 0
                    ' The chunk size is a quarter of the gateway's free tx mailboxes for g_can,
                    ' capped at &H5A (90) records, so at most 1440 bytes. Example: 200 free gives
                    ' 50 records, 800 bytes; 1000 queued bytes go as 800, then 200 in the same
                    ' run.
                    send_len = mSC.tx_mbx_free(g_can) >> 2
                    If send_len > &H5AS Then send_len = &H5AS
                    send_len *= 16
                    If (tx_len < send_len) Then
                        send_len = tx_len
                    End If
                    If (send_len > 0) Then
                        mSC.socket.NoDelay = True
                        mSC.socket.DontFragment = False
                        ' A copy: once counted as sent, tx_arr is written again from 0, maybe before
                        ' the asynchronous send has read it.
                        mSC.socket.BeginSend(mSC.tx_arr.Skip(tx_out).Take(send_len).ToArray, 0, send_len, 0, New AsyncCallback(AddressOf SendCallback), mSC)
                        tx_len -= send_len
                        tx_out += send_len
                        k += send_len
                    Else
                        ' No free mailboxes: a two-byte &HFF &HFF filler is sent synchronously
                        ' instead, and sending stops until the next tick.
                        tx_len = 0
                        Dim tx_dummy_arr As Byte() = New Byte() {&HFF, &HFF}
                        mSC.socket.Send(tx_dummy_arr, 0, 2, 0, ar)
                    End If
                End While
                If (k > 0) Then
                    ' Once everything queued has been handed out, both indexes return to 0, so
                    ' SendCanMsg refills tx_arr from its start.
                    mSC.tx_out += k
                    If (mSC.tx_out = mSC.tx_in) Then
                        mSC.tx_out = 0
                        mSC.tx_in = 0
                    End If
                End If
            End SyncLock

        Catch ex As Exception
            If (mSC.socket.Connected) Then
                mSC.socket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
                mSC.socket.Close()
            End If
            mEvConnect.Set()
        Finally
            ' Runs after both success and failure, so the timer either stops with the connection
            ' or is scheduled again.
            If (mSC.socket.Connected = False) Then
                If (mSC.tx_timer IsNot Nothing) Then
                    mSC.tx_timer.Dispose()
                    mSC.tx_timer = Nothing
                End If
            Else
                mSC.tx_timer = New Threading.Timer(New TimerCallback(AddressOf OnTimerTx), mSC, 1, 0)

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Completes both acknowledgement sends and data sends; errors from EndSend are ignored.
    ''' </summary>
    Private Shared Sub SendCallback(ByVal ar As IAsyncResult)
        Dim mSC As sockCAN = DirectCast(ar.AsyncState, sockCAN)
        If (mSC.socket Is Nothing) Then
            Exit Sub
        End If
        If (mSC.socket.Connected = False) Then
            Exit Sub
        End If
        Try
            mSC.socket.EndSend(ar)
        Catch ex As Exception

        End Try
    End Sub

    Shared Sub ClientBuffFree(ByVal handle As Integer)
        ' chht command....
        Dim USBpacket_mess(7) As Byte
        ' Goes through SendCanMsg's command branch (DLC 12) with _FF = 1 and eight zero bytes.
        SendCanMsg(handle, 0, 1, 12, USBpacket_mess)
    End Sub

    ''' <summary>
    ''' This and the following properties return values from the latest status answer for port
    ''' g_can, or 0 when no client is connected.
    ''' </summary>
    Default ReadOnly Property MessBalance(ByVal handle As Integer) As Integer
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .mess_balance(g_can)
            End With
        End Get
    End Property

    ReadOnly Property MessLost(ByVal handle As Integer) As UInteger
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .mess_lost(g_can)
            End With
        End Get
    End Property

    ReadOnly Property RxMbxFree(ByVal handle As Integer) As Byte
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .rx_mbx_free(g_can)
            End With
        End Get
    End Property

    ReadOnly Property TxMbxFree(ByVal handle As Integer) As Byte
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .tx_mbx_free(g_can)
            End With
        End Get
    End Property

    ReadOnly Property TxErrCount(ByVal handle As Integer) As Byte
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .tx_err_count(g_can)
            End With
        End Get
    End Property

    ReadOnly Property RxErrCount(ByVal handle As Integer) As Byte
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .rx_err_count(g_can)
            End With
        End Get
    End Property
    ReadOnly Property StatusCAN(ByVal handle As Integer) As Byte
        Get
            With mSC
                If .socket Is Nothing Then
                    Return 0
                End If
                If Not .socket.Connected Then
                    Return 0
                End If
                Return .can_status(g_can)
            End With
        End Get
    End Property
    ReadOnly Property isConnected(ByVal handle As Integer) As Boolean
        Get
            With mSC
                If .socket Is Nothing Then
                    Return False
                End If
                Return .socket.Connected
            End With
        End Get
    End Property


End Class
