' Appends byte blocks to a newly created file, handing each to a background worker that starts an
' asynchronous write. StartWriteFile opens the file and creates the worker. AddWriteFile passes a
' block straight to an idle worker or appends it to a buffer guarded by mLock. When a run
' completes, buffered bytes start the next run. StartWriteFile must succeed before AddWriteFile is
' called, and Dispose closes the writer and stream.
Imports System.IO

Public Class clsEventsTASK
End Class
Public Class clsWriteFile_TEMP
    Implements IDisposable


    Private WithEvents mBGW As System.ComponentModel.BackgroundWorker

    Private mFS As FileStream
    Private mBW As BinaryWriter

    Private disposedValue As Boolean = False        ' To detect redundant calls


    'File Write buffer
    Private mArr As Byte()

    'Guards mArr and mID
    Private ReadOnly mLock As New Object

    'File Write buffer Position
    Private mID As Integer = 0

    'File Name
    Private mFile As String = Nothing

    ''' <summary>
    ''' Returns False without opening anything if the path exists or this instance already has a
    ''' file; CreateNew still throws if the file appears between the check and the open.
    ''' </summary>
    Public Function StartWriteFile(ByVal _file As String) As Boolean

        'if File exists, return false
        If IO.File.Exists(_file) Then Return False

        If Me.mFile IsNot Nothing Then Return False

        Me.mFS = New FileStream(_file, FileMode.CreateNew)
        Me.mBW = New BinaryWriter(Me.mFS)

        Me.mFile = _file

        Me.mBGW = New System.ComponentModel.BackgroundWorker
        Me.mBGW.WorkerSupportsCancellation = True

        Return True

    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closes the writer before the stream it wraps, and only when a file was opened.
        If Not Me.disposedValue Then
            If Me.mFile IsNot Nothing Then
                Me.mBW.Close()
                Me.mFS.Close()

                Me.mFile = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Sub QueueBytes(ByVal _arr As Byte())
        ' Grows the buffer just enough: with mID 10 and a 4-byte block, a 12-byte buffer is
        ' resized to 14 bytes (indices 0 to 13).
        If Me.mArr Is Nothing OrElse Me.mArr.Length < Me.mID + _arr.Length Then
            ReDim Preserve Me.mArr(Me.mID + _arr.Length - 1)
        End If
        Array.Copy(_arr, 0, Me.mArr, Me.mID, _arr.Length)
        Me.mID = Me.mID + _arr.Length
    End Sub

    Private Function QueuedBytes() As Byte()
        ' Copies only the filled part, so unused capacity never reaches the file.
        Dim block(Me.mID - 1) As Byte
        Array.Copy(Me.mArr, block, Me.mID)
        Return block
    End Function

    Public Sub AddWriteFile(ByVal _arr As Byte())
        SyncLock Me.mLock
            If Me.mBGW.IsBusy Then
                QueueBytes(_arr)
                Return
            Else
                If Me.mID = 0 Then
                    Me.mBGW.RunWorkerAsync(_arr)
                    Return
                Else
                    ' The new block goes after the queued bytes, so the file receives blocks in
                    ' the order AddWriteFile got them.
                    QueueBytes(_arr)
                    Me.mBGW.RunWorkerAsync(QueuedBytes())
                    Me.mID = 0
                End If
            End If
        End SyncLock
    End Sub

    Private Sub CallbackWriteFile(ByVal ar As IAsyncResult)
        Dim bgw As System.ComponentModel.BackgroundWorker = CType(ar.AsyncState, System.ComponentModel.BackgroundWorker)

        If ar.IsCompleted Then
        End If
        ' Ends the write; a write that failed, such as on a full disk, throws its error here.
        Me.mFS.EndWrite(ar)

        Try
            mBGW.ReportProgress(100)
        Catch ex As InvalidOperationException
            ' The worker does not report progress, or its run has already completed.
        End Try

        bgw.CancelAsync()
    End Sub

    Private Sub mBGW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
    Handles mBGW.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        Dim i As Integer = 0

        ' Polls every 20 ms; after 500 tries (about 10 seconds) the run is cancelled and this
        ' block is not written.
        While Me.mFS.CanWrite = False

            Threading.Thread.Sleep(20)
            i += 1
            If i = 500 Then
                e.Cancel = True
                Return
            End If
        End While
        ' The worker is passed as state so CallbackWriteFile can read it back from the
        ' IAsyncResult.
        Me.mBW.BaseStream.BeginWrite(CType(e.Argument, Byte()), 0, CType(e.Argument, Byte()).Length, AddressOf Me.CallbackWriteFile, worker)
    End Sub

    Private Sub mBGW_RunWorkerCompleted(ByVal sender As Object, _
                                        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mBGW.RunWorkerCompleted


        ' Takes the same lock as AddWriteFile, so bytes queued while the worker was busy start the
        ' next run and the position resets together.
        SyncLock Me.mLock
            If Me.mID > 0 Then
                Me.mBGW.RunWorkerAsync(QueuedBytes())
                Me.mID = 0
                Return
            End If
        End SyncLock

    End Sub


    ''' <summary>
    ''' Nothing until StartWriteFile succeeds, and again after Dispose.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return Me.mFile
        End Get
    End Property

End Class
