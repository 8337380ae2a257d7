' Drives a CAN adapter over TCP, where each CAN frame travels as a fixed 16-byte record: a 4-byte
' tick word with the DLC in byte 3, a 4-byte little-endian ID with bit 30 marking extended IDs,
' and 8 data bytes. The constructor starts a 10 ms keep-alive timer, a one-second counter reset
' and a background connect. InitHardware opens the socket and arms an asynchronous read; its
' callback, DoRead, parses records, raises eventCANreceive and re-arms itself. SendCanMsg packs
' records into tx_arr, and a one-shot timer flushes them in one write. Socket failures funnel into
' ReConnect on a new thread, which closes the client and runs InitHardware again.
Imports System.Net.Sockets
Imports System.Threading

Public Class clsSyraVikModule_
    Implements System.IDisposable, IHwCAN

    Const HOST_CAN_MODULE As String = "192.168.99.100"
    Const MAX_TCP_PACKET As Integer = 1440 '/* tcp max 1460 */
    Const READ_MAX_MESS_IN_MS As Integer = 30
    Const READ_BUFFER_SIZE As Integer = (MAX_TCP_PACKET * 4) '// 5760
    Const WRITE_BUFFER_SIZE As Integer = 16
    Dim PORT_NUM_CAN As Integer = 10001
    Const TO_CONNECT_SyraVikModule As Integer = 1000 '// Time in ms to send OK and to connect again to the host
    ''' <summary>
    ''' Bit 30 of the 32-bit ID word marks an extended identifier in both directions; received IDs
    ''' are then masked to their low 29 bits.
    ''' </summary>
    Const MASK_SOCK_CAN_ID_EXT_ID As Integer = &H40000000

    Private client As TcpClient
    Public Event eventCANhardware As IHwCAN.eventCANhardwareEventHandler Implements IHwCAN.eventCANhardware
    Public Event eventCANreceive As IHwCAN.eventCANreceiveEventHandler Implements IHwCAN.eventCANreceive
    ''' <summary>
    ''' Outgoing batch of up to 90 records of 16 bytes; tx_id is the byte offset of the next free
    ''' record and, like TimerTx, is guarded by SyncLock tx_arr.
    ''' </summary>
    Dim tx_arr(MAX_TCP_PACKET - 1) As Byte
    Dim tx_id As Integer = 0
    Dim cbTimerTx As TimerCallback = AddressOf OnTimerTx
    Dim TimerTx As System.Threading.Timer
    Dim cbTimerRx As TimerCallback = AddressOf OnTimerRx
    Dim TimerRx As System.Threading.Timer
    ''' <summary>
    ''' VB array bounds make this 5761 bytes; DoRead keeps rx_id at most 4304 before each read, so
    ''' the largest read ends at 4304 + 1440 = 5744 and stays inside the array.
    ''' </summary>
    Dim rx_arr(READ_BUFFER_SIZE) As Byte
    ''' <summary>
    ''' Always a multiple of 16, since it only advances by whole records or resets to 0.
    ''' </summary>
    Dim rx_id As Integer = 0 '// in byte
    Dim rx_rest As Integer = 0 '// bytes of a partial record kept at rx_id
    Dim TimerConn As System.Threading.Timer
    Dim TimerSEC As System.Threading.Timer
    ''' <summary>
    ''' Per-second counters: rx_read and rx_avaible are bumped by DoRead and OnTimerRx and zeroed by
    ''' OnTimerSEC.
    ''' </summary>
    Dim rx_read As Integer = 0
    Dim rx_avaible As Integer = 0

    Sub New(ByVal _can As Byte)
        Dim cbTimerSEC As TimerCallback = AddressOf OnTimerSEC
        TimerSEC = New System.Threading.Timer(cbTimerSEC, Nothing, TO_CONNECT_SyraVikModule, TO_CONNECT_SyraVikModule)

        Dim cbTimerConn As TimerCallback = AddressOf OnTimerConn
        ' Keep-alive: every 10 ms OnTimerConn writes a 16-byte record of &HFF while connected.
        TimerConn = New System.Threading.Timer(cbTimerConn, Nothing, 10, 10)

        ' Connecting runs on its own thread so the constructor does not wait on the blocking
        ' Connect call.
        Dim t = New Thread(AddressOf Connect)
        t.Start(Nothing)
    End Sub

    ''' <summary>
    ''' Returns 0 on every path, so success is only visible through client.Connected; when an
    ''' existing client is disconnected, ReConnect is started and no read is armed here.
    ''' </summary>
    Public Function InitHardware(Optional bDeviceNr_p As Byte = 255) As Byte Implements IHwCAN.InitHardware
        ' Created up front but started only on a failure path, where it closes this client and
        ' calls InitHardware again.
        Dim tr = New Thread(AddressOf ReConnect)
        Try
            If client Is Nothing Then
                client = New TcpClient
                client.ReceiveBufferSize = READ_BUFFER_SIZE
                ' The send buffer is one record large, and NoDelay sends each Write without Nagle
                ' batching.
                client.SendBufferSize = WRITE_BUFFER_SIZE
                client.SendTimeout = TO_CONNECT_SyraVikModule
                client.ReceiveTimeout = TO_CONNECT_SyraVikModule
                client.NoDelay = True '/// Important

                ' A failed connect lands in the empty Catch and then in the ReConnect branch
                ' below, because the client is still not connected.
                client.Connect(HOST_CAN_MODULE, PORT_NUM_CAN)
            Else
                If client.Connected = False Then
                    tr.Start(Nothing)
                    Exit Function
                End If
            End If
        Catch ex As Exception
        End Try
        If client IsNot Nothing AndAlso client.Connected Then
            Try
                ' Parsing state is reset because DoRead assumes rx_arr starts at a record
                ' boundary.
                rx_id = 0
                rx_rest = 0
                ' The client is passed as the async state so DoRead can tell a failed read of an
                ' old, closed client from one of the current client.
                client.GetStream().BeginRead(rx_arr, rx_id, MAX_TCP_PACKET, New AsyncCallback(AddressOf DoRead), client)
            Catch ex As Exception
                tr.Start(Nothing)
            End Try
        Else        '//// wait sonme ms for the server and try to connect
            tr.Start(Nothing)
        End If

        Return 0
    End Function


    Public Function InitDefault() As Byte Implements IHwCAN.InitDefault
        Return 0
    End Function
    Public Function SetBoudrate(handle As Byte, Optional wBTR_p As Short = 20, Optional dwBaudrate_p As Integer = 0) As Byte Implements IHwCAN.SetBoudrate
        Return 0
    End Function

    Public Sub Connect(ByVal State As Object)
        InitHardware()
    End Sub
    ''' <summary>
    ''' The Finally runs InitHardware even if Disconnect throws; a still unreachable host makes
    ''' InitHardware start another ReConnect, so retries repeat with Disconnect's 100 ms pause
    ''' between them.
    ''' </summary>
    Public Sub ReConnect(ByVal State As Object)
        Try
            Disconnect()
        Catch ex As Exception
        Finally
            InitHardware()
        End Try
    End Sub
    Public Sub Disconnect()
        Try
            If client IsNot Nothing Then
                SyncLock client
                    client.Close()
                    client = Nothing
                End SyncLock
            End If
        Catch ex As Exception
        Finally
            ' The pause always runs and gives the adapter time before the next connect.
            Thread.Sleep(100)
        End Try
    End Sub

    ''' <summary>
    ''' Frames are only queued here and written later by OnTimerTx, so the returned 0 does not mean
    ''' the frame was sent; nothing is queued while disposing or disconnected, _dlc must not exceed
    ''' 8 to stay within its 16-byte record, and _arrData needs at least _dlc bytes.
    ''' </summary>
    Public Function SendCanMsg(ByVal handle As Byte, ByVal _id As UInt32, _FF As Byte, ByVal _dlc As Byte, _arrData() As Byte) As Byte Implements IHwCAN.SendCanMsg
        If (modStartUp.bDispose = False) AndAlso (Not client Is Nothing) AndAlso client.Connected Then
            Try
                If client.GetStream().CanWrite Then
                    SyncLock tx_arr
                        Dim _MsgCodeID As Int32 = 0
                        Dim i As Integer = 0
                        If _dlc > 0 Then
                            For i = 0 To _dlc - 1
                                tx_arr(tx_id + i + 8) = _arrData(i)
                            Next
                        End If
                        ' Byte 3 carries the DLC in its upper bits: DLC 8 gives 8 << 3 = &H40.
                        tx_arr(tx_id + 3) = _dlc << 3

                        ' Example: standard ID &H123 gives bytes 4..7 = 23 01 00 00; &H80 in _FF
                        ' adds bit 30, making byte 7 &H40.
                        _MsgCodeID = _id
                        If (_FF And &H80) <> 0 Then
                            _MsgCodeID = _MsgCodeID Or MASK_SOCK_CAN_ID_EXT_ID
                        End If
                        For i = 4 To 7
                            tx_arr(tx_id + i) = (_MsgCodeID And &HFF)
                            _MsgCodeID = _MsgCodeID >> 8
                        Next
                        ' RTR marks byte 3 with &HF1; with DLC 8 the byte becomes &H40 Or &HF1 =
                        ' &HF1, which the receive paths read as DLC 30 and clamp to 0.
                        If (_FF And &H40) <> 0 Then
                            tx_arr(tx_id + 3) = tx_arr(tx_id + 3) Or &HF1
                        End If

                        ' Each frame takes one whole record whatever its DLC; unused bytes keep
                        ' what an earlier frame left there.
                        tx_id += WRITE_BUFFER_SIZE
                        ' The first frame of a batch arms a 2 ms one-shot timer, so frames queued
                        ' within that window go out in one write.
                        If (TimerTx Is Nothing) AndAlso (tx_id > 0) Then
                            TimerTx = New System.Threading.Timer(cbTimerTx, Nothing, 2, 0)
                        End If
                    End SyncLock
                End If
            Catch ex As Exception
            Finally
                ' If all 90 records are still queued after 200 ms, the batch is dropped and the
                ' link restarted; the recheck under the lock skips this when OnTimerTx sent the
                ' batch during the sleep.
                If tx_id >= MAX_TCP_PACKET Then
                    Thread.Sleep(200)
                    SyncLock tx_arr
                        If tx_id >= MAX_TCP_PACKET Then
                            tx_id = 0 '//* no reset break out */
                            If Not TimerTx Is Nothing Then
                                TimerTx.Dispose()
                                TimerTx = Nothing
                            End If
                            Dim t = New Thread(AddressOf ReConnect)
                            t.Start(Nothing)
                        End If
                    End SyncLock
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Disposing TimerTx first lets the next SendCanMsg arm a fresh timer, holding tx_arr stops new
    ''' records during the write, and the stream lock keeps the keep-alive in OnTimerConn from
    ''' interleaving with the batch.
    ''' </summary>
    Private Sub OnTimerTx(ByVal State As Object)
        SyncLock tx_arr
            Try
                If Not TimerTx Is Nothing Then
                    TimerTx.Dispose()
                    TimerTx = Nothing
                End If
                SyncLock client.GetStream()
                    client.GetStream().Write(tx_arr, 0, tx_id) 'send days las, SyraVikModule needs a long time to WriteInit
                End SyncLock
                tx_id = 0 '/// _Home Reset
            Catch ex As Exception
                ' On a failed write the queued frames are discarded and the link is restarted.
                tx_id = 0
                Dim t = New Thread(AddressOf ReConnect)
                t.Start(Nothing)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Polling reader that reschedules itself as a one-shot timer, after 1 ms when connected and 10
    ''' ms otherwise, and stops only when client is Nothing or disposal has begun.
    ''' </summary>
    Private Sub OnTimerRx(ByVal State As Object)
        Thread.CurrentThread.Priority = ThreadPriority.Highest
        If client Is Nothing Then
            Return
        End If
        If modStartUp.bDispose Then
            Disconnect()
            Exit Sub
        End If

        Dim cCanMsg As New clsUSB_SysTec.tCanMsgStruct
        ReDim cCanMsg.m_bData(7)
        Dim dwWaitMS = 10
        Dim count As Integer = 0
        ' Statics persist across timer calls; tmo counts consecutive polls that read nothing.
        Static tmo As Integer = 0
        Static RX_MESS_IN_MS As Long = 0
        Try
            If client.Connected Then
                dwWaitMS = 1
                If client.GetStream.CanRead Then
                    rx_read += 1
                    If client.Available >= 32 Then
                        rx_avaible += 1
                        ' Only whole records are read: 37 available bytes give (37 >> 4) << 4 =
                        ' 32, two records.
                        count = (client.Available >> 4) << 4
                        ' At most 30 records, 480 bytes, are taken per poll.
                        If count > (30 * WRITE_BUFFER_SIZE) Then '// max cans in list refresh
                            count = (30 * WRITE_BUFFER_SIZE)
                        End If
                        count = client.GetStream.Read(rx_arr, 0, count)
                        RX_MESS_IN_MS += 1
                        Dim i As Integer = 0
                        Dim ticks As UInt32 = 0 '// timer in HW

                        While (i < count)
                            cCanMsg.m_bDLC = rx_arr(i + 3) >> 3
                            ' The tick word is the first four bytes in native byte order, so it
                            ' includes byte 3 with the DLC and RTR bits.
                            ticks = Runtime.InteropServices.Marshal.ReadInt32(rx_arr, i)

                            If (cCanMsg.m_bDLC > 8) Then
                                cCanMsg.m_bDLC = 0 '// SIG ERROR HW
                            End If
                            i += 4

                            cCanMsg.m_dwID = Runtime.InteropServices.Marshal.ReadInt32(rx_arr, i)
                            If (cCanMsg.m_dwID And MASK_SOCK_CAN_ID_EXT_ID) <> 0 Then '//extented id
                                cCanMsg.m_bFF = &H80 'MSG_EXTENDED;
                            Else
                                cCanMsg.m_bFF = 0
                            End If
                            ' A remote request carries the &HF1 mark that the send ORs into byte 3.
                            If (rx_arr(i - 1) And &HF1) = &HF1 Then
                                cCanMsg.m_bFF = cCanMsg.m_bFF + &H40 'MSG_RTR
                            End If
                            ' The mask clears the flag bits above the 29-bit identifier, bit 30
                            ' among them.
                            cCanMsg.m_dwID = cCanMsg.m_dwID And &H1FFFFFFF
                            i += 4

                            If cCanMsg.m_bDLC <> 0 Then
                                Array.Copy(rx_arr, i, cCanMsg.m_bData, 0, cCanMsg.m_bDLC)
                            End If
                            ' m_bData is the same array for every record of this poll, so a
                            ' handler that keeps it sees it overwritten by the next record.
                            RaiseEvent eventCANreceive(HANDLE_DEVICE.CAN1, cCanMsg, ticks)

                            i = i + 8
                        End While
                    End If
                End If
                If count = 0 Then
                    tmo += 1
                    ' More than 1000 consecutive empty polls restart the link.
                    If tmo > TO_CONNECT_SyraVikModule Then
                        tmo = 0
                        '//* restart connection */
                        Dim t = New Thread(AddressOf ReConnect)
                        t.Start(Nothing)
                    End If
                Else '//// init not read, wait MOT send out all can messages En READY_SEND
                    tmo = 0
                End If
            Else
                '// wait sonme ms for the server and try to connect
                Try
                    If Not modStartUp.bDispose Then
                        ' On a failed connect ReConnect takes over, and the outer Finally still
                        ' reschedules the poll despite Exit Sub.
                        client.Connect(HOST_CAN_MODULE, PORT_NUM_CAN)
                    End If
                Catch ex As Exception
                    '// wait sonme ms for the server and try to connect
                    Dim t = New Thread(AddressOf ReConnect)
                    t.Start(Nothing)
                    Exit Sub
                End Try
            End If

        Catch ex As Exception
            Dim t = New Thread(AddressOf ReConnect)
            t.Start(Nothing) '/// Auto Reconnect
        Finally
            If (TimerRx IsNot Nothing) Then
                TimerRx.Dispose()
                TimerRx = Nothing
            End If
            ' Re-arming in Finally keeps polling after handled errors.
            TimerRx = New System.Threading.Timer(cbTimerRx, Nothing, dwWaitMS, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when BeginRead completes, parses every whole record from rx_id, then arms the next read
    ''' after the bytes kept, so each completed read arms the next one.
    ''' </summary>
    Private Sub DoRead(ByVal ar As IAsyncResult)
        ' Statics persist across callbacks; within one callback the same data array serves every
        ' record raised.
        Static count As Integer = 0
        Static ticks As UInt32 = 0
        Static cCanMsg As New clsUSB_SysTec.tCanMsgStruct
        ReDim Preserve cCanMsg.m_bData(7)

        Try
            count = client.GetStream().EndRead(ar)
            If count = 0 Then
                ' The adapter closed the connection.
                Dim t = New Thread(AddressOf ReConnect)
                t.Start(Nothing)
                Exit Sub
            End If
            ' Keep the bytes of a partial trailing record for the next read.
            count += rx_rest
            ' Example: 5 bytes kept from the last read plus 40 new give 45; 45 And &HF keeps 13
            ' for next time and 32 bytes, two records, are parsed.
            rx_rest = count And &HF
            count -= rx_rest
            rx_read += (count >> 4)

            While count > 0
                ticks = Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id)
                ' Steps to byte 3 to read the DLC; the ID starts one byte later.
                rx_id += 3

                cCanMsg.m_bDLC = rx_arr(rx_id) >> 3
                If (cCanMsg.m_bDLC > 8) Then
                    cCanMsg.m_bDLC = 0 '// SIG ERROR HW
                End If
                rx_id += 1

                cCanMsg.m_dwID = Runtime.InteropServices.Marshal.ReadInt32(rx_arr, rx_id)
                If (cCanMsg.m_dwID And MASK_SOCK_CAN_ID_EXT_ID) <> 0 Then '//extented id
                    cCanMsg.m_bFF = &H80 'MSG_EXTENDED;
                Else
                    cCanMsg.m_bFF = 0
                End If
                ' A remote request carries the &HF1 mark that the send ORs into byte 3.
                If (rx_arr(rx_id - 1) And &HF1) = &HF1 Then
                    cCanMsg.m_bFF = cCanMsg.m_bFF + &H40 'MSG_RTR
                End If
                cCanMsg.m_dwID = cCanMsg.m_dwID And &H1FFFFFFF
                rx_id += 4

                If cCanMsg.m_bDLC <> 0 Then
                    Array.Copy(rx_arr, rx_id, cCanMsg.m_bData, 0, cCanMsg.m_bDLC)
                End If
                RaiseEvent eventCANreceive(HANDLE_DEVICE.CAN1, cCanMsg, ticks)
                rx_id += 8
                count -= WRITE_BUFFER_SIZE
            End While
            ' At or past three full reads (4320) the kept bytes move to offset 0, so the next read
            ' still fits in the array.
            If rx_id >= (4320) Then
                ' Move the partial record to the start of the buffer.
                Array.Copy(rx_arr, rx_id, rx_arr, 0, rx_rest)
                rx_id = 0
            End If
            rx_avaible += 1
            ' The read appends after the kept bytes and asks for 1440 - rx_rest, so kept plus new
            ' bytes never exceed 1440 from rx_id.
            client.GetStream().BeginRead(rx_arr, rx_id + rx_rest, MAX_TCP_PACKET - rx_rest, New AsyncCallback(AddressOf DoRead), client)
        Catch ex As Exception
            ' Restart the link only when the failed read belongs to the current connection.
            If (ar.AsyncState Is client) AndAlso Not disposed Then
                ' Disconnect closing an old client makes its pending read fail here; without the
                ' check each ReConnect would start another.
                Dim t = New Thread(AddressOf ReConnect)
                t.Start(Nothing)
            End If
        End Try
    End Sub

    Private Sub OnTimerConn(ByVal State As Object)
        ' A record of all &HFF bytes serves as the keep-alive marker.
        Static OK_Conn() As Byte = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
        If Not modStartUp.bDispose Then
            Try
                If Not client Is Nothing AndAlso (client.Connected AndAlso client.GetStream().CanWrite) Then
                    SyncLock client.GetStream()
                        client.GetStream().Write(OK_Conn, 0, WRITE_BUFFER_SIZE)
                    End SyncLock
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub OnTimerSEC(ByVal State As Object)
        rx_read = 0
        rx_avaible = 0
    End Sub
    ''' <summary>
    ''' With no body it returns 0 and shuts nothing down; cleanup happens in Dispose.
    ''' </summary>
    Public Function Shutdown() As Byte Implements IHwCAN.Shutdown
    End Function

#Region "IDisposable Support"
    Public Sub Dispose() Implements System.IDisposable.Dispose, IHwCAN.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Setting disposed before Disconnect makes the DoRead failure it causes skip the
        ' reconnect.
        If Not Me.disposed Then
            If disposing Then
                Me.disposed = True
                TimerSEC.Dispose()
                TimerConn.Dispose()
                ' Taken under the tx_arr lock because SendCanMsg and OnTimerTx also create and
                ' clear TimerTx.
                SyncLock tx_arr
                    If Not TimerTx Is Nothing Then
                        TimerTx.Dispose()
                        TimerTx = Nothing
                    End If
                End SyncLock
                If Not TimerRx Is Nothing Then
                    TimerRx.Dispose()
                    TimerRx = Nothing
                End If
                Disconnect()
            End If
        End If
        ' Also marks the object disposed when called with disposing False, in which case nothing
        ' is released.
        Me.disposed = True
    End Sub
#End Region

    Protected disposed As Boolean = False
    Protected m_fIsFinalized As Boolean = False
    ''' <summary>
    ''' Only stores and returns the flag; nothing in this class acts on it.
    ''' </summary>
    Public Property IsFinalized() As Boolean Implements IHwCAN.IsFinalized
        Get
            Return m_fIsFinalized
        End Get
        Set(ByVal value As Boolean)
            m_fIsFinalized = value
        End Set
    End Property
End Class
