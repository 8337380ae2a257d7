Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The remote-module player: plays the remote module of the Remote tab, a TCP client of the program's file server
''' (TCP 10003), with the FS_HEAD frames of modFileSOCK: pd = FS_RS, pc, comm, mask, info (4 bytes,
''' little-endian), len (2 bytes), the data, FS_RS, and one more FS_RS when that makes the length odd.
''' </summary>
Friend Class RemoteModulePlayer
    Implements IDisposable

    Friend ReadOnly Client As New TcpClient
    Private ReadOnly buf As New List(Of Byte)

    Friend Sub New()
        Dim t0 As DateTime = Now
        Do
            Try
                Client.Connect(IPAddress.Loopback, 10003)
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Loop Until Client.Connected OrElse (Now - t0).TotalSeconds > 10
    End Sub

    Friend Shared Function Frame(ByVal comm As Byte, ByVal mask As Byte, ByVal info As UInteger, ByVal data() As Byte) As Byte()
        Dim f As New List(Of Byte) From {SyraVik.modFileSOCK.FS_RS, 0, comm, mask}
        f.AddRange(BitConverter.GetBytes(info))
        f.AddRange(BitConverter.GetBytes(CUShort(data.Length)))
        f.AddRange(data)
        f.Add(SyraVik.modFileSOCK.FS_RS)
        If f.Count Mod 2 = 1 Then f.Add(SyraVik.modFileSOCK.FS_RS)
        Return f.ToArray()
    End Function

    Friend Sub Send(ByVal comm As Byte, ByVal mask As Byte, ByVal info As UInteger, ByVal data() As Byte)
        Dim f() As Byte = Frame(comm, mask, info, data)
        Client.GetStream().Write(f, 0, f.Length)
    End Sub

    ''' <summary>
    ''' Reads the program's next frame: comm, mask, info and data (the head's fields). The UI thread
    ''' is pumped meanwhile: the tab's handlers of the server's events run there (Invoke).
    ''' </summary>
    Friend Function Receive() As Tuple(Of Byte, Byte, UInteger, Byte())
        Dim s As NetworkStream = Client.GetStream()
        Dim t0 As DateTime = Now
        Do
            Do While buf.Count > 0 AndAlso buf(0) <> SyraVik.modFileSOCK.FS_RS
                buf.RemoveAt(0)
            Loop
            If buf.Count >= 10 Then
                Dim len As Integer = BitConverter.ToUInt16(buf.ToArray(), 8)
                If buf.Count >= 11 + len Then
                    Dim f() As Byte = buf.Take(11 + len).ToArray()
                    buf.RemoveRange(0, 11 + len)
                    If buf.Count > 0 AndAlso buf(0) = SyraVik.modFileSOCK.FS_RS AndAlso (buf.Count = 1 OrElse buf(1) <> 0) Then buf.RemoveAt(0)
                    Return Tuple.Create(f(2), f(3), BitConverter.ToUInt32(f, 4), f.Skip(10).Take(len).ToArray())
                End If
            End If
            If (Now - t0).TotalSeconds > 5 Then Return Nothing
            If s.DataAvailable Then
                Dim chunk(2047) As Byte
                Dim n As Integer = s.Read(chunk, 0, chunk.Length)
                buf.AddRange(chunk.Take(n))
            Else
                NodeFixture.Pump(10)
            End If
        Loop
    End Function

    ''' <summary>The next count bytes the program sent, as they came (UI thread pumped).</summary>
    Friend Function ReceiveRaw(ByVal count As Integer) As Byte()
        Dim t0 As DateTime = Now
        Do While buf.Count < count AndAlso (Now - t0).TotalSeconds < 5
            If Client.GetStream().DataAvailable Then
                Dim chunk(2047) As Byte
                buf.AddRange(chunk.Take(Client.GetStream().Read(chunk, 0, chunk.Length)))
            Else
                NodeFixture.Pump(10)
            End If
        Loop
        Return buf.Take(count).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
    End Sub

End Class
