Imports System

Public Class clsSyraVikSOCK_OLD
    Implements IDisposable
    ''' <summary>
    ''' Raised once for each received data frame; the handle argument is always 1 and the last
    ''' argument is the decoded info word.
    ''' </summary>
    Event eventCANreceive(_handle As Byte, ByRef _sCAN As clsUSB_SysTec.tCanMsgStruct, _info As UInt32)

    ''' <summary>
    ''' Bit 30 (&amp;H40000000) of the 32-bit ID word marks an extended-ID frame on the wire.
    ''' </summary>
    Private Const MASK_SOCK_CAN_ID_EXT_ID = 1073741824
    ''' <summary>
    ''' Each frame on the wire is 16 bytes: an info word in bytes 0 to 3 (with the DLC shifted left
    ''' by 3 in byte 3), the ID word in bytes 4 to 7, and up to 8 data bytes in bytes 8 to 15.
    ''' </summary>
    Private Const LEN_CAN_PACKET = 16
    Private Const MAX_TCP_PACKET = 90 * LEN_CAN_PACKET
    Private client As Net.Sockets.TcpClient
    Private TimerSEC As Threading.Timer
    Private TimerTx As Threading.Timer

    Private Const SOCK_COMM_NULL = 0
    Private Const SOCK_COMM_FREE_TX_BUFF = 1
    ''' <summary>
    ''' Free buffer space last reported by the peer in a SOCK_COMM_FREE_TX_BUFF command packet;
    ''' OnTimerTx holds queued frames while this is below 64.
    ''' </summary>
    Private free_tx_buff As Integer = 300
    ''' <summary>
    ''' An all-&amp;HFF frame, whose first word reads as -1, which is the layout StreamReceiver
    ''' treats as a command packet; it is sent as a receipt.
    ''' </summary>
    Private receipt_arr() As Byte = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}

    Private strName As String
    Private Const TX_PACKET_BUFF = 32
    ''' <summary>
    ''' The send queue holds 32 * 1440 = 46080 bytes, and tx_id is both the next write offset and
    ''' the number of queued bytes.
    ''' </summary>
    Private tx_arr(TX_PACKET_BUFF * MAX_TCP_PACKET - 1) As Byte
    Private tx_id As Integer = 0
    ''' <summary>
    ''' Holds 5761 bytes; reads land at rx_id and the buffer is compacted once rx_id reaches 4320,
    ''' so a further 1440-byte read plus leftover bytes still fits.
    ''' </summary>
    Private rx_arr(4 * MAX_TCP_PACKET) As Byte
    Private rx_id As Integer = 0
    ''' <summary>
    ''' rx_read counts parsed frames and rx_avaible counts completed reads; OnTimerSEC zeroes both
    ''' every second.
    ''' </summary>
    Private rx_read As Integer = 0
    Private rx_avaible As Integer = 0

    Public Sub New(_client As Net.Sockets.TcpClient)
        client = _client
        ' From here on, every frame sent on the hardware side is queued to this client through
        ' SendCanMsg.
        AddHandler modHwCAN.hwCAN.eventCANsend, AddressOf SendCanMsg
        client.ReceiveBufferSize = 8 * MAX_TCP_PACKET
        client.SendBufferSize = MAX_TCP_PACKET
        client.NoDelay = True
        client.Client.DontFragment = True
        strName = client.Client.RemoteEndPoint.ToString
        evCAN.CauseEvent_BalloonMessage(2000, "Connect client", strName, ToolTipIcon.Info)
        ' IPv4 clients get 5 second timeouts and all others get 30 seconds.
        If client.Client.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
            client.SendTimeout = 5000
            client.ReceiveTimeout = 5000
        Else
            client.SendTimeout = 30000
            client.ReceiveTimeout = 30000
        End If
        ' The first read starts at offset 0, and StreamReceiver re-arms each following read
        ' itself.
        client.GetStream.BeginRead(rx_arr, rx_id, MAX_TCP_PACKET, New AsyncCallback(AddressOf StreamReceiver), Nothing)
        Dim timecallSEC As Threading.TimerCallback = AddressOf Me.OnTimerSEC

        TimerSEC = New Threading.Timer(timecallSEC, Nothing, 1000, 1000)
    End Sub

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            strName = Value
        End Set
    End Property

    ''' <summary>
    ''' Encodes one frame into tx_arr at tx_id. For example, _id=&amp;H123, _dlc=2, standard ID:
    ''' byte 3 = 2&lt;&lt;3 = &amp;H10, bytes 4 to 7 = 23 01 00 00, data at bytes 8 and 9.
    ''' </summary>
    Public Sub SendCanMsg(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, ByRef _arr() As Byte)
        If Not bDispose Then
            If Not client Is Nothing Then
                If Not client.Connected Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            Try
                SyncLock tx_arr
                    Dim i As Integer = 0
                    Dim j As Integer = 0

                    If _dlc Then
                        For j = 0 To _dlc - 1
                            tx_arr(tx_id + j + &H8) = _arr(j)
                        Next j
                    End If
                    tx_arr(tx_id + 3) = _dlc << 3
                    i = _id
                    ' Bit &H80 of _FF selects an extended ID.
                    If (_FF And &H80) Then
                        i = i Or MASK_SOCK_CAN_ID_EXT_ID
                    End If
                    ' The ID is written low byte first, in the order StreamReceiver reads back
                    ' with Marshal.ReadInt32.
                    For j = &H4 To &H7 Step 1
                        tx_arr(tx_id + j) = i And &HFF
                        i >>= 8
                    Next
                    ' Bit &H40 of _FF marks a remote request, so &HF1 is ORed into byte 3; a DLC-0
                    ' request gives &HF1.
                    If (_FF And &H40) Then
                        tx_arr(tx_id + 3) = tx_arr(tx_id + 3) Or &HF1
                    End If
                    tx_id += LEN_CAN_PACKET
                    ' Only the first frame after a flush starts a one-shot timer firing 1 ms
                    ' later; later frames just append until that timer runs.
                    If tx_id = LEN_CAN_PACKET Then
                        TimerTx = New Threading.Timer(New Threading.TimerCallback(AddressOf OnTimerTx), Nothing, 1, 0)
                    End If
                End SyncLock
                mess_Tx += 1
            Catch ex As Exception
            Finally
                ' Runs even after an exception. When the queue is full, the code waits 1 s; if it
                ' still has not drained, the queue is dropped and the connection disposed.
                If tx_id >= TX_PACKET_BUFF * MAX_TCP_PACKET Then
                    Threading.Thread.Sleep(1000)
                    If tx_id Then
                        tx_id = 0
                        If Not TimerTx Is Nothing Then
                            TimerTx.Dispose()
                            TimerTx = Nothing
                        End If
                        Me.Dispose(True)
                    End If
                End If
            End Try
        End If
    End Sub

    Private Sub OnTimerTx(State As Object)
        If Not bDispose Then
            Try
                If client.GetStream.CanWrite Then
                    ' Exit Sub still passes through Finally.
                    If free_tx_buff < 64 Then
                        client.GetStream.Write(receipt_arr, 0, LEN_CAN_PACKET)
                        client.GetStream.Flush()
                        Exit Sub
                    End If
                    SyncLock tx_arr
                        Dim i As Integer = 0
                        ' The length is taken and tx_id reset inside the lock, so SendCanMsg waits
                        ' and then appends from offset 0.
                        Dim len As Integer = tx_id
                        tx_id = 0
                        Do While (len > 0)
                            ' Writes go out in chunks of at most 480 bytes (30 frames); 1000
                            ' queued bytes go out as 480, 480 and 40.
                            Dim l As Integer = 480
                            If len < l Then
                                l = len
                            End If
                            client.GetStream.Write(tx_arr, i, l)
                            client.GetStream.Flush()
                            i += l
                            len -= l
                        Loop
                    End SyncLock
                End If
            Catch ex As Exception
                ' Any write failure closes the connection.
                Dispose()
            Finally
                If Not TimerTx Is Nothing Then
                    TimerTx.Dispose()
                    TimerTx = Nothing
                End If
                ' Frames still queued (the peer had too little free buffer) are sent on the next tick.
                If tx_id AndAlso Not disposed Then TimerTx = New Threading.Timer(New Threading.TimerCallback(AddressOf OnTimerTx), Nothing, 1, 0)
            End Try
        End If
    End Sub

    Private Sub StreamReceiver(ar As IAsyncResult)
        ' Static locals keep their values across callbacks; iRest carries the byte count of an
        ' incomplete frame.
        Static iPaket As Integer = 0
        Static iLast As Integer = 0
        Static iCount As Integer
        Static iRest As Integer = 0
        Static uiInforeceived As UInt32 = 0
        Static can As clsUSB_SysTec.tCanMsgStruct = New clsUSB_SysTec.tCanMsgStruct
        ' Makes sure the reused frame always has room for 8 data bytes.
        ReDim Preserve can.m_bData(7)
        Dim value As Integer = 0
        Try
            SyncLock client.GetStream
                iCount = client.GetStream.EndRead(ar)
            End SyncLock
            If bDispose Then
                Exit Sub
            End If

            ' The bytes of a packet split over two reads stay at rx_id and count with the next read.
            iCount += iRest
            ' Example: 37 new bytes with iRest 0 give iRest 5 and iCount 32, so two frames are
            ' parsed.
            iRest = iCount And &HF
            iCount = iCount And &HFFFFFFF0
            rx_read += iCount >> 4
            Do While iCount > 0
                ' The info word is read first. A negative value is turned into its magnitude with
                ' bit 28 set: -5 becomes &H10000005. A value of -1 marks a command packet.
                value = System.Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id)
                If (value >= 0) Then
                    uiInforeceived = value
                Else
                    uiInforeceived = (Math.Abs(value) Or &H10000000)
                End If

                rx_id += 3
                ' The DLC is the top five bits of byte 3, and values above 8 are forced to 0.
                can.m_bDLC = rx_arr(rx_id) >> &H3
                If can.m_bDLC > 8 Then
                    can.m_bDLC = 0
                End If
                rx_id += 1
                can.m_dwID = System.Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id)
                If (can.m_dwID And MASK_SOCK_CAN_ID_EXT_ID) Then
                    can.m_bFF = &H80
                Else
                    can.m_bFF = 0
                End If
                ' A remote request carries the &HF1 mark that the send ORs into byte 3.
                If (rx_arr(rx_id - 1) And &HF1) = &HF1 Then
                    can.m_bFF += &H40
                End If
                ' Bits 29 to 31 are stripped once the extended flag has been taken from bit 30.
                can.m_dwID = can.m_dwID And &H1FFFFFFF
                rx_id += &H4

                If can.m_bDLC Then
                    Array.Copy(rx_arr, rx_id, can.m_bData, 0, can.m_bDLC)
                End If
                ' A command packet is not raised as an event. Its data holds two Int32 values, and
                ' the first is applied to the command chosen by the ID, here the peer's free
                ' buffer size.
                If value <> -1 Then
                    RaiseEvent eventCANreceive(1, can, uiInforeceived)
                Else
                    If value Then
                        iPaket = System.Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id)
                        iLast = System.Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id + 4)
                        Select Case can.m_dwID
                            Case SOCK_COMM_FREE_TX_BUFF
                                free_tx_buff = iPaket
                        End Select
                    End If
                End If
                ' 3 + 1 + 4 + 8 = 16 bytes, which moves rx_id to the next frame.
                rx_id += &H8
                iCount -= LEN_CAN_PACKET
            Loop
            ' The leftover partial-frame bytes are moved to the start so the buffer does not run
            ' off its end.
            If rx_id >= 4320 Then
                Array.Copy(rx_arr, rx_id, rx_arr, 0, iRest)
                rx_id = 0
            End If
            rx_avaible += 1
            ' When nothing is queued, each read is answered with a receipt frame.
            If (tx_id = 0) Then
                If client.Connected Then
                    If client.GetStream.CanWrite Then
                        client.GetStream.Write(receipt_arr, 0, LEN_CAN_PACKET)
                        client.GetStream.Flush()
                    End If
                End If
            End If
            SyncLock client.GetStream
                Try
                    ' The next read appends after the leftover bytes, so a split frame ends up
                    ' contiguous.
                    client.GetStream.BeginRead(rx_arr, rx_id + iRest, MAX_TCP_PACKET, New AsyncCallback(AddressOf StreamReceiver), Nothing)
                Catch ex As Exception
                    Dispose(True)
                End Try
            End SyncLock
        Catch ex As Exception
            Dispose(True)
        End Try
    End Sub

    ''' <summary>
    ''' Fires every second, resetting the counters and sending a receipt when the queue is empty;
    ''' once bDispose is set, it only disposes itself.
    ''' </summary>
    Private Sub OnTimerSEC(State As Object)
        If bDispose Then
            Try
                TimerSEC.Dispose()
                TimerSEC = Nothing
            Catch ex As Exception
            End Try
            Exit Sub
        End If
        rx_read = 0
        rx_avaible = 0
        Try
            If Not client Is Nothing Then
                If Not bDispose Then
                    If client.Connected Then
                        If client.GetStream.CanWrite Then
                            If tx_id = 0 Then
                                client.GetStream.Write(receipt_arr, 0, LEN_CAN_PACKET)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Has no body and returns 0.
    ''' </summary>
    Public Shadows Function Shutdown() As Byte
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Repeat calls do nothing because of disposed. Nulling client makes later SendCanMsg calls
    ''' exit at their null check.
    ''' </summary>
    Protected Overridable Shadows Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                evCAN.CauseEvent_BalloonMessage(2000, "Disconnect client", strName, ToolTipIcon.Warning)
                Try
                    client.Client.Close()
                Catch ex As Exception
                End Try
                If Not TimerSEC Is Nothing Then
                    TimerSEC.Dispose()
                    TimerSEC = Nothing
                End If
                If Not TimerTx Is Nothing Then
                    TimerTx.Dispose()
                    TimerTx = Nothing
                End If
                client = Nothing
                ' Set only on the disposing path.
                Me.IsFinalized = True
            End If
        End If
        disposed = True
    End Sub
    Protected m_fIsFinalized As Boolean = False
    Protected disposed As Boolean = False

    Public Property IsFinalized() As Boolean
        Get
            Return Me.m_fIsFinalized
        End Get
        Set(ByVal value As Boolean)
            Me.m_fIsFinalized = value
        End Set
    End Property
End Class
