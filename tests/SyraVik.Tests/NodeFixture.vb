Imports System.Windows.Forms
Imports System.Xml.Linq
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The node fixture: the program's data files in a temporary folder, the CAN server of clsHwCAN
''' and a loopback client playing the gateway (16-byte frames, byte 0 the CRC-8), and a node
''' window opened as frmMain's node list opens it.
''' </summary>
Friend Class NodeFixture
    Implements IDisposable

    Friend ReadOnly Folder As String
    Friend Gateway As TcpClient
    Friend Form As SyraVik.frmNND
    ''' <summary>Frames the program sent to the gateway: CAN id (29 bits) and data.</summary>
    Friend ReadOnly Sent As New List(Of KeyValuePair(Of Integer, Byte()))
    ''' <summary>Answers the gateway gives by itself: a frame with this id gets these data back.</summary>
    Friend ReadOnly Replies As New Dictionary(Of Integer, Byte())
    Private ReadOnly reader As Thread

    Friend Sub New()
        Folder = UpdateCheckTests.LoadCopy()
        If SyraVik.modStartUp.arrNNDopen Is Nothing Then ReDim SyraVik.modStartUp.arrNNDopen(4, 255)
        If SyraVik.modStartUp.arrCAN Is Nothing Then
            ReDim SyraVik.modStartUp.arrCAN(4)
            For i As Integer = 1 To 4
                ReDim SyraVik.modStartUp.arrCAN(i).arrNND(255)
            Next
        End If
        Dim tray As IntPtr = SyraVik.modStartUp.TrayForm.Handle
        ' A new adapter and CAN server on a free port for each test: the server takes one gateway
        ' and listens again only after it has seen that one go. (Its server joins the adapter in
        ' hwCAN, so that is cleared first.)
        SyraVik.modHwCAN.hwCAN = Nothing
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        SyraVik.modSyraVikSock.PORT_NUM_CAN_SERVER = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        SyraVik.modHwCAN.hwCAN = New SyraVik.clsHwCAN
        ' A connection is taken when the server acknowledges the status answers (FF FF).
        Dim t0 As DateTime = Now
        Do
            Gateway = New TcpClient
            Try
                Gateway.Connect(IPAddress.Loopback, SyraVik.modSyraVikSock.PORT_NUM_CAN_SERVER)
                ' Status answers (DLC code 10) on ports 0-3: 64 tx mailboxes free.
                For port As Integer = 0 To 3
                    Dim st(15) As Byte
                    st(2) = CByte(port) : st(3) = 10 << 4 : st(&HD) = 64
                    Write(st)
                Next
                Gateway.GetStream().ReadTimeout = 1000
                Dim ack(1) As Byte
                If Gateway.GetStream().Read(ack, 0, 2) = 2 AndAlso ack(0) = &HFF Then Exit Do
            Catch ex As IOException
            Catch ex As SocketException
            End Try
            Gateway.Close()
            Thread.Sleep(200)
        Loop Until (Now - t0).TotalSeconds > 10
        Gateway.GetStream().ReadTimeout = Timeout.Infinite
        reader = New Thread(AddressOf Read) With {.IsBackground = True}
        reader.Start()
        Thread.Sleep(300)
    End Sub

    ''' <summary>Sends one frame on CAN 1 (an id above 7FF is extended).</summary>
    Friend Sub Send(ByVal id As Integer, ParamArray data() As Byte)
        Dim fr(15) As Byte
        fr(3) = CByte(data.Length << 4)
        Array.Copy(BitConverter.GetBytes(If(id > &H7FF, id Or &H40000000, id)), 0, fr, 4, 4)
        Array.Copy(data, 0, fr, 8, data.Length)
        Write(fr)
    End Sub

    Private Sub Write(ByVal fr() As Byte)
        fr(0) = SyraVik.modSyraVikSock.CalculateCRC8_TAB(fr, 0, 1, 15)
        Gateway.GetStream().Write(fr, 0, 16)
    End Sub

    Private Sub Read()
        Dim s As NetworkStream = Gateway.GetStream()
        Dim buf As New List(Of Byte), chunk(1023) As Byte
        Try
            Do
                Dim n As Integer = s.Read(chunk, 0, chunk.Length)
                If n = 0 Then Exit Do
                buf.AddRange(chunk.Take(n))
                Do While buf.Count >= 2
                    If buf(0) = &HFF AndAlso buf(1) = &HFF Then buf.RemoveRange(0, 2) : Continue Do
                    If buf.Count < 16 Then Exit Do
                    Dim fr() As Byte = buf.Take(16).ToArray()
                    buf.RemoveRange(0, 16)
                    Dim id As Integer = BitConverter.ToInt32(fr, 4) And &H1FFFFFFF
                    SyncLock Sent
                        Sent.Add(New KeyValuePair(Of Integer, Byte())(id, fr.Skip(8).Take(fr(3) >> 4).ToArray()))
                    End SyncLock
                    If Replies.ContainsKey(id) Then Send(id, Replies(id))
                Loop
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Pumps the UI thread until a frame with this id was sent, or 5 s pass.</summary>
    Friend Function WaitSent(ByVal id As Integer, Optional ByVal ms As Integer = 5000) As Byte()
        Dim t0 As DateTime = Now
        Do
            SyncLock Sent
                For Each f In Sent
                    If f.Key = id Then Sent.Remove(f) : Return f.Value
                Next
            End SyncLock
            Pump(20)
        Loop Until (Now - t0).TotalMilliseconds > ms
        Return Nothing
    End Function

    Friend Shared Sub Pump(ByVal ms As Integer)
        Dim t0 As DateTime = Now
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop Until (Now - t0).TotalMilliseconds >= ms
    End Sub

    ''' <summary>
    ''' Opens the node window as frmMain.ContecstNND_Properties does, for a node that frmMain's
    ''' Chip_Connect has stored from its info answer.
    ''' </summary>
    Friend Function Open(ByVal nnd As Byte, Optional ByVal serial As String = "12345678") As SyraVik.frmNND
        With SyraVik.modStartUp.arrCAN(1).arrNND(nnd)
            .NND = nnd : .SerialStr = serial : .OBJs = 0 : .isBooting = False
        End With
        ' The program's UI thread runs in a WinForms context (BackgroundWorker events come back to it).
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' clsBoot's timers synchronize on the main window (frmMain's default instance): one made
        ' on this thread, which the test pumps.
        If SyraVik.My.MyProject.Forms.frmMain.InvokeRequired Then SyraVik.My.MyProject.Forms.frmMain = Nothing
        Dim main As IntPtr = SyraVik.My.MyProject.Forms.frmMain.Handle
        Form = New SyraVik.frmNND(1, nnd, SyraVik.modCAN.find_CRIS(nnd), -1)
        Form.Show()
        Pump(200)
        Return Form
    End Function

    ''' <summary>Calls a private member of the node window (a handler or routine of frmNND).</summary>
    Friend Function [Call](ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(SyraVik.frmNND).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, args)
    End Function

    Friend Function Field(ByVal name As String) As Object
        Return GetType(SyraVik.frmNND).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form)
    End Function

    Friend Function DB() As XDocument
        Return XDocument.Load(Path.Combine(Folder, "TBus-5.0.xml"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim remote As Boolean = Form IsNot Nothing AndAlso Form.TabPage_Remote IsNot Nothing
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        Pump(100)
        ' The Remote tab's file server closes its listener 2 s after the window.
        If remote Then Thread.Sleep(2500)
        Gateway.Close()
        ' The server's send timer goes on while its (shared) socket counts as connected.
        SyraVik.modStartUp.evCAN.CauseEvent_evReconnectCAN(0)
        Thread.Sleep(300)
        Try : Directory.Delete(Folder, True) : Catch ex As IOException : End Try
    End Sub

End Class
