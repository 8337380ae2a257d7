''' <summary>
''' The logic analyser window: a ctrlAnalizer showing the state bit 0 of chosen objects (NND, OBJ
''' on bus g_can) over a CAN log read by clsReadFile.
''' </summary>
Public Class frmAnalizer

    Private mKeys As New List(Of String)
    Private mOBJs As New List(Of Integer)

    Private Sub frmAnalizer_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Lines may be added before a log is opened; Rebuild then finds no messages.
        Analizer.ReadFile = New clsReadFile
    End Sub

    Private Sub tsbOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbOpen.Click
        If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim rf As New clsReadFile
        Analizer.ReadFile = rf
        UseWaitCursor = True
        If rf.Open(OpenFileDialog1.FileName) Then
            tsslInfo.Text = OpenFileDialog1.FileName & ": " & rf.CountMess & " messages, " & rf.CountSEC & " s"
        Else
            tsslInfo.Text = "Can't read " & OpenFileDialog1.FileName
        End If
        UseWaitCursor = False
    End Sub

    ''' <summary>Registers object NNOO (hex) as the next line of the analyser.</summary>
    Private Sub tsbAddOBJ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbAddOBJ.Click
        Dim nnd, obj As Byte
        Try
            nnd = Convert.ToByte(Mid(tstOBJ.Text, 1, 2), 16)
            obj = Convert.ToByte(Mid(tstOBJ.Text, 3, 2), 16)
        Catch ex As Exception
            tsslInfo.Text = "NND and OBJ in hex, e.g. 0A05"
            Return
        End Try
        If Analizer.ItemsCount > MAX_OBJ_ANALIZER OrElse obj >= MAX_OBJ Then Return
        Dim coll As New collHandler
        coll.handler = Analizer.Handle
        coll.index = Analizer.ItemsCount
        coll.extra = 1
        Dim key As String = "A|" & Analizer.Handle.ToString & "|" & Analizer.ItemsCount
        modVOBJ.OBJ_AddHandle(g_can, nnd, obj, key, coll)
        mKeys.Add(key)
        mOBJs.Add((CInt(g_can) << 16) Or (CInt(nnd) << 8) Or obj)
        ' Type 0: the line shows the state bit (OnPaint and the cursor states skip other types).
        Analizer.arrTypeView(Analizer.ItemsCount).type = 0
        Analizer.ItemsCount += 1
        tsslInfo.Text = "#" & modMCS51.byteHEX(nnd) & "(" & modMCS51.byteHEX(obj) & ") line " & Analizer.ItemsCount
        Analizer.Rebuild()
    End Sub

    Private Sub tsbZoomIn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbZoomIn.Click
        If Analizer.GridScale > 10 Then Analizer.SetGridTime(Analizer.GridScale \ 2)
    End Sub

    Private Sub tsbZoomOut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbZoomOut.Click
        If Analizer.GridScale < 60000 Then Analizer.SetGridTime(Analizer.GridScale * 2)
    End Sub

    Private Sub Analizer_evAnalizer_Mesure(ByRef _mesure As STRUCT_VIEW) Handles Analizer.evAnalizer_Mesure
        tsslInfo.Text = "A " & _mesure.ms_c0 & " ms  B " & _mesure.ms_c1 & " ms  B-A " & (_mesure.ms_c1 - _mesure.ms_c0) & " ms"
    End Sub

    Private Sub frmAnalizer_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        For i As Integer = 0 To mKeys.Count - 1
            modVOBJ.OBJ_RemoveHandle(CByte(mOBJs(i) >> 16), CByte((mOBJs(i) >> 8) And 255), CByte(mOBJs(i) And 255), mKeys(i))
        Next
    End Sub

End Class
