Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class SyraVikServerTests

    <Fact>
    Public Sub Crc8Table_MatchesBitwiseCrc8()
        Dim buf() As Byte = {&H0, &H12, &H0, &H80, &H34, &H12, &H0, &H40, 1, 2, 3, 4, 5, 6, 7, &HFF}
        Dim tail(14) As Byte
        Array.Copy(buf, 1, tail, 0, 15)
        Assert.Equal(SyraVik.modBoot.CalculateCRC8(tail), SyraVik.modSyraVikSock.CalculateCRC8_TAB(buf, 0, 1, 15))
        Assert.Equal(SyraVik.modBoot.CalculateCRC8(tail, &H5A), SyraVik.modSyraVikSock.CalculateCRC8_TAB(buf, &H5A, 1, 15))
    End Sub

    ''' <summary>
    ''' The gateway side: connect to the server, report free tx mailboxes, then receive the frame
    ''' built for hwCAN.SendCanMsg.
    ''' </summary>
    <Fact>
    Public Sub SendCanMsg_BuildsGatewayFrame()
        Dim port As Integer = AppServiceTests.FreePort()
        SyraVik.modSyraVikSock.PORT_NUM_CAN_SERVER = port
        ' The server greets a new client with a balloon posted to the tray form (BeginInvoke).
        Dim tray As IntPtr = SyraVik.modStartUp.TrayForm.Handle
        SyraVik.modHwCAN.hwCAN = Nothing     ' the server joins the hwCAN it finds, so it waits for this one
        SyraVik.modHwCAN.hwCAN = New SyraVik.clsHwCAN
        Using gw As New TcpClient
            Dim t0 As DateTime = Now
            Do
                Try
                    gw.Connect(IPAddress.Loopback, port)
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Loop Until gw.Connected OrElse (Now - t0).TotalSeconds > 10
            Dim s As NetworkStream = gw.GetStream()
            s.ReadTimeout = 5000
            ' Status answer (DLC code 10) for port 1: 64 tx mailboxes free.
            Dim st(15) As Byte
            st(3) = 10 << 4
            st(&HD) = 64
            st(0) = SyraVik.modSyraVikSock.CalculateCRC8_TAB(st, 0, 1, 15)
            s.Write(st, 0, 16)
            Dim ack(1) As Byte
            s.Read(ack, 0, 2)       ' the server's receipt (FF FF): the status answer is taken

            SyraVik.modHwCAN.hwCAN.SendCanMsg(1, &H10002020UI, &H80, 3, New Byte() {&HA1, &HB2, &HC3, 0, 0, 0, 0, 0})

            Dim fr(15) As Byte, n As Integer = 0
            Do While n < 16
                Dim r As Integer = s.Read(fr, n, 16 - n)
                If r = 0 Then Exit Do
                n += r
                ' Skip the two-byte receipt acknowledgement (FF FF) the server sends for a status frame.
                If n >= 2 AndAlso fr(0) = &HFF AndAlso fr(1) = &HFF Then
                    Array.Copy(fr, 2, fr, 0, n - 2)
                    n -= 2
                End If
            Loop
            Assert.Equal(16, n)
            Assert.Equal(SyraVik.modSyraVikSock.CalculateCRC8_TAB(fr, 0, 1, 15), fr(0))
            Assert.Equal(0, fr(2))                  ' port 1
            Assert.Equal(3 << 4, CInt(fr(3)))       ' DLC nibble
            Assert.Equal(&H50002020UI, BitConverter.ToUInt32(fr, 4))  ' 29-bit id flag
            Assert.Equal(New Byte() {&HA1, &HB2, &HC3}, fr.Skip(8).Take(3).ToArray())
        End Using
    End Sub

End Class
