''' <summary>
''' The list of messages to send (frmMain's Chip tab, frmMessages). Column 0 starts (">") and
''' stops ("||") a row: a started row sends its CAN frame every Period ms through hwCAN.
''' </summary>
Public Class ctrlSendMsg

    ''' <summary>Toggles the row's sending when its column 0 is clicked (frmMessages calls it for Start/Stop all).</summary>
    Public Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        If e.ColumnIndex <> 0 OrElse e.RowIndex < 0 Then Return
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If row.Cells(0).Value = "||" Then
            StopRow(row)
            Return
        End If
        Dim tmr As Timer
        Try
            tmr = NewSendTimer(row)
        Catch ex As Exception
            PrintMessage("Send: " & ex.Message, "Red", False)
            Return
        End Try
        row.Tag = tmr
        row.Cells(0).Value = "||"
        row.Cells(0).Style.BackColor = Color.Lime
        tmr.Start()
    End Sub

    ''' <summary>A timer sending the row's frame: id in hex, data as hex bytes ("00 11 …", "_" for none).</summary>
    Private Function NewSendTimer(ByVal row As DataGridViewRow) As Timer
        Dim can As Byte = CByte(row.Cells("ColumnCAN").Value)
        Dim id As UInt32 = Convert.ToUInt32(row.Cells("ColumnID").Value.ToString, 16)
        Dim hex() As String = row.Cells("ColumnData").Value.ToString.Replace("_", "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim data(7) As Byte
        Dim dlc As Byte = CByte(Math.Min(hex.Length, 8))
        For i As Integer = 0 To dlc - 1
            data(i) = Convert.ToByte(hex(i), 16)
        Next
        ' The same id forms as frmSendMessage.mess_init.
        If CBool(row.Cells("ColumnGate").Value) Then id = (CUInt(SyraVik_J1939.ChangeID(id)) << 16) Or &HFDE0UI
        If CBool(row.Cells("ColumnCANProtocol").Value) Then id = id >> 3
        Dim tmr As New Timer
        tmr.Interval = CInt(row.Cells("ColumnPeriod").Value)
        AddHandler tmr.Tick, Sub() hwCAN.SendCanMsg(can, id, &H80, dlc, data)
        Return tmr
    End Function

    Private Sub StopRow(ByVal row As DataGridViewRow)
        Dim tmr As Timer = TryCast(row.Tag, Timer)
        If tmr IsNot Nothing Then tmr.Dispose()
        row.Tag = Nothing
        row.Cells(0).Value = ">"
        row.Cells(0).Style.BackColor = Color.Red
    End Sub

    Public Sub deleterow(ByVal i As Integer)
        StopRow(DataGridView1.Rows(i))
        DataGridView1.Rows.RemoveAt(i)
    End Sub

    Private Sub StopAll()
        For Each row As DataGridViewRow In DataGridView1.Rows
            If row.Tag IsNot Nothing Then StopRow(row)
        Next
    End Sub

End Class
