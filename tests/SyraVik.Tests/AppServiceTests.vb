Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class AppServiceTests

    Friend Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>An APP client: lines end in CR both ways.</summary>
    Private Class AppClient
        Inherits TcpClient
        Public Sub New(ByVal port As Integer)
            MyBase.New("127.0.0.1", port)
            GetStream.ReadTimeout = 5000
        End Sub
        Public Sub Send(ByVal line As String)
            Dim b() As Byte = Text.Encoding.ASCII.GetBytes(line & vbCr)
            GetStream.Write(b, 0, b.Length)
        End Sub
        Public Function ReadLine() As String
            Dim sb As New Text.StringBuilder
            Do
                Dim c As Integer = GetStream.ReadByte()
                If c < 0 OrElse c = 13 Then Return sb.ToString
                sb.Append(ChrW(c))
            Loop
        End Function
    End Class

    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim t0 As DateTime = Now
        Do Until cond() OrElse (Now - t0).TotalSeconds > 5
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' The APP service as the start runs it: log-in replies, the commands that become CAN frames or
    ''' act in the program, an unknown command, and the broadcasts of a received frame and of the stop.
    ''' </summary>
    <Fact>
    Public Sub AppService_CommandsAndBroadcasts()
        SyraVik.modMain.LoadData(Path.GetDirectoryName(GetType(AppServiceTests).Assembly.Location))
        Dim marker As String = Path.Combine(Path.GetTempPath(), "syravik-restart-" & Guid.NewGuid().ToString("N"))
        Dim script As String = marker & ".sh"
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch " & marker & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        SyraVik.modStartUp.PATH_APP = script
        If SyraVik.modHwCAN.hwCAN Is Nothing Then
            SyraVik.modSyraVikSock.PORT_NUM_CAN_SERVER = FreePort()
            SyraVik.modHwCAN.hwCAN = New SyraVik.clsHwCAN
        End If
        Dim frames As New List(Of String)
        Dim onSend As SyraVik.clsHwCAN.eventCANsendEventHandler =
            Sub(c As Byte, id As UInteger, ff As Byte, dlc As Byte, ByRef arr() As Byte)
                SyncLock frames
                    frames.Add(c & " " & Hex(id) & " " & BitConverter.ToString(arr, 0, dlc))
                End SyncLock
            End Sub
        Dim prints As New List(Of String)
        Dim onPrint As SyraVik.clsEventsCAN.evPrintMessageEventHandler = Sub() prints.Add(SyraVik.modCAN.prnText)
        AddHandler SyraVik.modHwCAN.hwCAN.eventCANsend, onSend
        AddHandler SyraVik.modStartUp.evCAN.evPrintMessage, onPrint
        SyraVik.modSocket.PORT_NUM_APP = FreePort()
        SyraVik.modSocket.StartSocketServers()
        Threading.Thread.Sleep(300)
        Try
            Using app As New AppClient(SyraVik.modSocket.PORT_NUM_APP), log As New AppClient(SyraVik.modSocket.PORT_NUM_APP)
                app.Send("CONNECT|APP1")
                Assert.Equal("JOIN", app.ReadLine())
                log.Send("CONNECT|APP1")
                Assert.Equal("REFUSE", log.ReadLine())
                log.Send("CONNECT|LOG1")
                Assert.Equal("JOIN", log.ReadLine())
                app.Send("CONNECT|LOG1")
                Assert.Equal("REFUSE", app.ReadLine())      ' and LOG1 stays the logger

                app.Send("OBJ|0120050101")
                app.Send("IOBJ|010703")
                app.Send("MESS|01210044" & "02AABB")
                app.Send("FLASH|0120|/tmp/fw.hex")
                app.Send("HELLO|x")
                app.Send("PRINTDB|RSUL")
                app.Send("BALLON|hello")
                app.Send("RESTART|RSUL")
                WaitFor(Function() prints.Count >= 2 AndAlso File.Exists(marker))
                Assert.Equal({"1 2041FE0 05-FF-01-01-02-00-FF-FF", "1 1020FFE0 03", "1 88422 AA-BB"}, frames.ToArray())
                Assert.Equal(CByte(&H20), SyraVik.modSocket.sock_flash_nnd)
                Assert.Equal("/tmp/fw.hex", SyraVik.modSocket.sock_flash_path)
                Assert.Equal({"SyraVik database TBus 5.0", "hello"}, prints.ToArray())
                Assert.True(File.Exists(marker))

                ' An inter-object frame from node 20 (an id above 0x10000000): LOGOBJ first to the logger, IOBJ to all.
                Dim msg As New SyraVik.clsUSB_SysTec.tCanMsgStruct
                msg.m_dwID = &H10200400
                msg.m_bFF = &H80
                msg.m_bDLC = 3
                msg.m_bData = New Byte() {5, 6, 7, 0, 0, 0, 0, 0}
                SyraVik.modStartUp.evCAN.StoreResvMess(1, msg, 0)
                Assert.StartsWith("LOGOBJ?<& 81002000   05 06 07 __", log.ReadLine())
                Assert.Equal("IOBJ|0120050607", log.ReadLine())
                Assert.Equal("IOBJ|0120050607", app.ReadLine())

                log.Send("DISCONNECT")
                WaitFor(Function() Not SyraVik.modSocket.logging)
                Assert.False(SyraVik.modSocket.logging)
                SyraVik.modSocket.StopSocketServers()
                Assert.Equal("OFF", app.ReadLine())
            End Using
        Finally
            RemoveHandler SyraVik.modHwCAN.hwCAN.eventCANsend, onSend
            RemoveHandler SyraVik.modStartUp.evCAN.evPrintMessage, onPrint
        End Try
    End Sub

    ''' <summary>
    ''' A LOG client that drops without DISCONNECT: the broadcast that finds it gone ends logging, so
    ''' the next received frame is not logged to it (a null client would end the gateway's read), and
    ''' the other clients still get that broadcast.
    ''' </summary>
    <Fact>
    Public Sub AppService_DroppedLoggerEndsLogging()
        SyraVik.modMain.LoadData(Path.GetDirectoryName(GetType(AppServiceTests).Assembly.Location))
        SyraVik.modSocket.PORT_NUM_APP = FreePort()
        SyraVik.modSocket.StartSocketServers()
        Try
            Dim log As AppClient = Nothing
            WaitFor(Function()
                        Try
                            log = New AppClient(SyraVik.modSocket.PORT_NUM_APP)
                        Catch ex As SocketException
                        End Try
                        Return log IsNot Nothing
                    End Function)
            ' No clients left from other tests: LOG2 comes before APP2 in the table.
            GetType(SyraVik.modSocket).GetField("clientsAPP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing).Clear()
            Dim app As New AppClient(SyraVik.modSocket.PORT_NUM_APP)
            app.Send("CONNECT|APP2")
            Assert.Equal("JOIN", app.ReadLine())
            log.Send("CONNECT|LOG2")
            Assert.Equal("JOIN", log.ReadLine())
            log.Client.LingerState = New LingerOption(True, 0)
            log.Close()
            Dim n As Integer = 0
            WaitFor(Function()
                        n += 1
                        SyraVik.modSocket.BroadcastAPP("ALARM|012007" & n.ToString("X2"))
                        Return Not SyraVik.modSocket.logging
                    End Function)
            Assert.False(SyraVik.modSocket.logging)
            For i As Integer = 1 To n
                Assert.Equal("ALARM|012007" & i.ToString("X2"), app.ReadLine())
            Next
            app.Close()
            Dim msg As New SyraVik.clsUSB_SysTec.tCanMsgStruct With {.m_dwID = &H10200400, .m_bFF = &H80, .m_bDLC = 1, .m_bData = New Byte(7) {}}
            SyraVik.modStartUp.evCAN.StoreResvMess(1, msg, 0)
        Finally
            SyraVik.modSocket.StopSocketServers()
        End Try
    End Sub

    ''' <summary>
    ''' A client whose CONNECT line is already waiting when its connection is made, as the APP
    ''' listener makes it, gets JOIN: the line is not raised before the APP handler is attached.
    ''' A line that the commands cannot take ends the connection, which the client sees.
    ''' </summary>
    <Fact>
    Public Sub AppService_ConnectSentWithTheConnectionIsJoined()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Using app As New AppClient(CType(listener.LocalEndpoint, IPEndPoint).Port), accepted As TcpClient = listener.AcceptTcpClient()
                app.Send("CONNECT|T1")
                WaitFor(Function() accepted.Available > 0)
                Dim connection As New SyraVik.UserConnection(accepted)
                Assert.Equal("JOIN", app.ReadLine())
                app.Send("DISCONNECT")
                WaitFor(Function() Not CType(GetType(SyraVik.modSocket).GetField("clientsAPP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Hashtable).Contains("T1"))
                app.Send("MESS")
                Assert.Equal(-1, app.GetStream.ReadByte())
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Remote control: another program moves the mouse over the tray form's PictureBox1 (X command,
    ''' Y argument), as a WM_MOUSEMOVE to its window; X or Y 0 is no command.
    ''' </summary>
    <Fact>
    Public Sub RemoteCommand_MouseMoveOnTrayPictureStartsCommand()
        Dim pic As IntPtr = SyraVik.modStartUp.TrayForm.PictureBox1.Handle
        Dim got As New List(Of String)
        Dim onStart As SyraVik.clsEventsCAN.evCommandStartEventHandler = Sub() got.Add(Hex(SyraVik.modStartUp.command_X) & " " & Hex(SyraVik.modStartUp.command_Y))
        AddHandler SyraVik.modStartUp.evCAN.evCommandStart, onStart
        Try
            Const WM_MOUSEMOVE As Integer = &H200
            SyraVik.modOBJ.SendMessage(pic, WM_MOUSEMOVE, IntPtr.Zero, New IntPtr((&H21 << 16) Or &H20))
            SyraVik.modOBJ.SendMessage(pic, WM_MOUSEMOVE, IntPtr.Zero, New IntPtr(&H21 << 16))
        Finally
            RemoveHandler SyraVik.modStartUp.evCAN.evCommandStart, onStart
        End Try
        Assert.Equal({"20 21"}, got.ToArray())
    End Sub

End Class
