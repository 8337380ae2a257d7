Imports System.Net.Sockets

Public Class UserConnection
    Private Const READ_BUFFER_SIZE As Integer = 8192
    Private client As TcpClient
    Private readBuffer(READ_BUFFER_SIZE) As Byte
    Private strName As String
    Private tx_num As Long = 0
    Private rx_num As Long = 0
    Private strPending As String = ""

    Public Sub New(ByVal client As TcpClient)
        Me.client = client
        ' Turns off Nagle batching so each short line is sent at once.
        Me.client.NoDelay = True
        ' The APP handler is attached before the first read, so a line that is already waiting is handled.
        AddHandler LineReceived, AddressOf RxSockCommandsAPP
        Me.client.GetStream.BeginRead(readBuffer, 0, READ_BUFFER_SIZE, AddressOf StreamReceiver, Nothing)
    End Sub

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value
        End Set
    End Property

    Public Function SendData(ByVal Data As String) As Boolean
        Try
            ' Locking the stream keeps lines sent from several threads from interleaving.
            SyncLock client.GetStream
                Dim Stream As New System.IO.StreamWriter(client.GetStream())
                Stream.Write(Data + vbCr)
                Stream.Flush()
            End SyncLock

            Return True
        Catch ex As Exception
        End Try
        ' Any failure, including a call after Close, returns False instead of throwing.
        Return False
    End Function

    Public Event LineReceived(sender As UserConnection, ByVal Data As String)

    Private Sub StreamReceiver(ByVal ar As IAsyncResult)
        If bDispose = True Then Exit Sub
        Try
            'Finish asynchronous read into readBuffer and get number of bytes read.
            Dim bytesRead As Integer
            SyncLock client.GetStream
                bytesRead = client.GetStream.EndRead(ar)
            End SyncLock
            Dim strbuffer As String = strPending & System.Text.Encoding.ASCII.GetString(readBuffer, 0, bytesRead)
            ' No new read is started on this path, so a closed peer ends the read loop; any
            ' exception below ends it the same way and closes the link, so the client sees it
            ' end and the next send to it fails.
            If bytesRead = 0 Then
                'If no bytes were read server has close.
                client.Close()
                Exit Sub
            End If

            Dim LineArray() As String = Split(strbuffer, vbCr)

            ' Only parts followed by a CR are raised. Text after the last CR is kept for the next read, e.g.
            ' "a\rb\rc" raises "a" and "b" and keeps "c".
            For i = 0 To UBound(LineArray) - 1
                ' Handlers run on the read-callback thread, not the Windows Forms UI thread.
                RaiseEvent LineReceived(Me, LineArray(i))
            Next
            strPending = LineArray(UBound(LineArray))

            'Begin a new asynchronous read into readBuffer.
            SyncLock client.GetStream
                client.GetStream.BeginRead(readBuffer, 0, READ_BUFFER_SIZE, AddressOf StreamReceiver, Nothing)
            End SyncLock
        Catch ex As Exception
            If client IsNot Nothing Then client.Close()
        End Try

    End Sub
    Public Sub Close()
        client.Close()
        client = Nothing
    End Sub
End Class
