' Received log records are collected and shown as one grid row per ID, while a second grid holds a
' list of messages to send that can be edited, reordered, saved and reloaded. Records arrive
' through evCAN.evLogMessage into the LogStr text buffer under LogLock, and TimerLog drains that
' buffer on the form thread. Each record is parsed by strTomesstruct, merged into an existing row
' by changestrinrow, or added as a new row with a name looked up in the PGN or message databases.
' Per-CAN flags come from xdocDB through LoadSettings into CANlist; the two checkboxes write them
' back to xdocDB and then reload CANlist. Option Compare Text makes every String "=" in this file
' case-insensitive, so hex IDs such as "18fef100" and "18FEF100" match.
Option Compare Text
Imports ExtendedControls
Imports System.Windows
Imports System.Windows.Forms
Imports System
Imports System.Xml.Linq
Imports System.Threading
Imports System.Timers
Imports System.IO


Public Class frmMessages
    ''' <summary>
    ''' Raised with the new TimerLog interval in milliseconds each time the interval combo changes,
    ''' including when Load sets its first index.
    ''' </summary>
    Public Event intervalchanged(interval As Integer)
    ''' <summary>
    ''' One parsed record. In the log path, interval holds the five-digit stamp text added by
    ''' EventLogMessage, not a period.
    ''' </summary>
    Private Structure messtruct
        Dim can As String
        Dim id As String
        Dim data As String
        Dim rx As Boolean
        Dim info As String
        Dim name As String
        Dim interval As String
        Dim count As Integer
        Dim time As DateTime
    End Structure
    ''' <summary>
    ''' One CAN entry from xdocDB. CAN and CANstr are both read from ID_CAN; records are matched
    ''' against CANstr.
    ''' </summary>
    Private Structure CANstruct
        Dim CAN As Byte
        Dim CANstr As String
        Dim SyraVikProtocol As Boolean
        Dim SAE1939 As Boolean
    End Structure
    ''' <summary>
    ''' Set by changestrinrow and read right after it by TimerLog_Elapsed to decide whether the
    ''' record needs a new grid row.
    ''' </summary>
    Private messexist As Boolean = False
    ''' <summary>
    ''' Starts False, so the first click on the ID header sorts in descending order.
    ''' </summary>
    Private idsortorder As Boolean = False
    ''' <summary>
    ''' Once the log grid holds more rows than this, EventLogMessage stops TimerLog; ClearLogGrid
    ''' starts it again.
    ''' </summary>
    Private Const MAX_LOG_RECORDS = 2000
    Dim ctrlsendmes As New ctrlSendMsg
    Dim SaveFileDialog1 As New SaveFileDialog
    Dim OpenFileDialog1 As New OpenFileDialog
    ''' <summary>
    ''' Cell separator in .imess files. Every cell is written with one after it, including the last
    ''' cell of a row.
    ''' </summary>
    Dim splitchar As Char = "\"

    ''' <summary>
    ''' Records joined end to end, each ending with char_def. It is appended by the event handler
    ''' and emptied by the timer, both under LogLock.
    ''' </summary>
    Dim LogStr As String = ""
    Dim LogLock As New Object
    Private WithEvents TimerLog As New System.Timers.Timer

    ''' <summary>
    ''' Current record, shared by TimerLog_Elapsed, changestrinrow and FillMessBuff. changestrinrow
    ''' works on this field, not on its argument.
    ''' </summary>
    Dim mess As messtruct
    Dim messbuffer As New List(Of messtruct)
    Dim CANlist As New List(Of CANstruct)

    ''' <summary>
    ''' Hosts the send-list control, sets the default combo choices, subscribes to the log event,
    ''' loads CAN settings and starts TimerLog last.
    ''' </summary>
    Private Sub frmMessages_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.SplitContainer1.Panel2.Controls.Add(ctrlsendmes)
        ctrlsendmes.DataGridView1.Columns("ColumnData").Width = 160
        ctrlsendmes.DataGridView1.Columns("ColumnName").Width = 200
        ctrlsendmes.DataGridView1.AllowUserToAddRows = False
        TSCBInterval.SelectedIndex = 4
        TSCBCAN.SelectedIndex = 0
        ' Minimum and maximum share the current width, so only the height can change, up to the
        ' tallest screen working area.
        MinimumSize = New Size(Me.Size.Width, 0)
        MaximumSize = New Size(Me.Size.Width, CheckScreensResolutions.Height)

        AddHandler evCAN.evLogMessage, AddressOf EventLogMessage
        LoadSettings()
        ChBCANbyProtocol.Left = ToolStrip1.Left + ToolStrip1.Width + border
        ChBSAE1939.Left = ChBCANbyProtocol.Left + ChBCANbyProtocol.Width + border

        Thread.Sleep(500)
        ' With the form as SynchronizingObject, Elapsed runs on the form thread, so the grid work
        ' in TimerLog_Elapsed happens there.
        TimerLog.SynchronizingObject = Me
        TimerLog.Interval = 500
        TimerLog.AutoReset = True
        TimerLog.Start()
    End Sub
    ''' <summary>
    ''' Rebuilds CANlist from scratch. The element texts convert implicitly to Boolean and Byte, so
    ''' a value that does not convert throws here. Because CANstruct is a structure, each Add stores
    ''' its own copy of _CANlist.
    ''' </summary>
    Private Sub LoadSettings()
        CANlist = New List(Of CANstruct)
        Dim _CANlist As CANstruct
        For Each xEl2 As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
            _CANlist.SyraVikProtocol = xEl2.Elements("CAN_byProtocol").Value
            _CANlist.CAN = xEl2.Elements("ID_CAN").Value
            _CANlist.CANstr = xEl2.Elements("ID_CAN").Value
            _CANlist.SAE1939 = xEl2.Elements("CAN_SAE1939").Value
            CANlist.Add(_CANlist)
        Next
    End Sub
    ''' <summary>
    ''' Appends one record plus a space and a five-digit stamp of seconds*1000+milliseconds. At
    ''' 12.345 s past the minute the stamp is "12345", and at 3.007 s it is "03007". The stamp
    ''' restarts every minute, which changestrinrow corrects for. Over the row limit the record is
    ''' dropped and TimerLog stops.
    ''' </summary>
    Private Sub EventLogMessage(_str As String)
        If DataGridView1.Rows.Count > MAX_LOG_RECORDS Then
            TimerLog.Stop()
            Exit Sub
        End If

        SyncLock LogLock
            LogStr += _str + " " + (DateTime.Now.Second * 1000 + DateTime.Now.Millisecond).ToString("D5") + CStr(char_def)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Takes the whole buffer and clears it inside the lock, then parses outside the lock, so
    ''' producers wait only for the split.
    ''' </summary>
    Private Sub TimerLog_Elapsed(sender As Object, e As ElapsedEventArgs) Handles TimerLog.Elapsed
        Dim str() As String
        Dim recordIndex As Integer
        Try
            If bDispose Then Exit Sub

            SyncLock LogLock
                ' Leaving the Sub from inside SyncLock still releases LogLock.
                If LogStr = "" Then Exit Sub
                str = Split(LogStr, CStr(char_def))
                LogStr = ""
            End SyncLock

            ' Stops one short of UBound because the text after the last char_def is empty. For
            ' example, "A" & c & "B" & c splits into "A", "B" and "".
            For recordIndex = 0 To UBound(str) - 1
                Try
                ' A record that is filtered out by CAN or fails to parse comes back as an empty
                ' structure with can = Nothing, so it is skipped.
                mess = strTomesstruct(str(recordIndex))
                If Not IsNothing(mess.can) Then
                    ' Updates any row that already has this ID. Only IDs that are not yet in the
                    ' grid go on to the naming and the new row.
                    changestrinrow(str(recordIndex))
                    If Not messexist Then
                        mess.name = ""
                        For Each can_el In CANlist
                            If mess.can = can_el.CANstr Then
                                ' CANs flagged SAE1939 take their name from the PGN database.
                                ' Other CANs look for a send-list row with the same CAN and the
                                ' same data, ignoring spaces and underscores, and use that row's
                                ' ID for the lookup.
                                If can_el.SAE1939 Then
                                    mess.name = FindPGNName(mess.id)
                                Else
                                    For Each gridrow As DataGridViewRow In ctrlsendmes.DataGridView1.Rows
                                        If mess.can = gridrow.Cells("ColumnCAN").Value.ToString _
                                            And mess.data.Replace(" ", "").Replace("_", "") = gridrow.Cells("ColumnData").Value.ToString.Replace(" ", "").Replace("_", "") Then

                                            mess.name = FindPGNName(gridrow.Cells("ColumnID").Value.ToString)
                                            ' The name is kept, but no element is appended when
                                            ' xdocMessDB already has this SyraVik_ID.
                                            If CheckExistingMessInDB(mess.id) Then Exit For
                                            Dim xEl As XElement = <Element></Element>
                                            xEl.Add(<SAE_ID><%= gridrow.Cells("ColumnID").Value.ToString %></SAE_ID>)
                                            xEl.Add(<SyraVik_ID><%= mess.id %></SyraVik_ID>)
                                            xEl.Add(<PGN_Name><%= mess.name %></PGN_Name>)
                                            xEl.Add(<Name><%= gridrow.Cells("ColumnName").Value.ToString %></Name>)
                                            xEl.Add(<Info>-</Info>)
                                            xdocMessDB.Element("Table").Element("Message").Add(xEl)
                                            ' Each new mapping is written to the file at once,
                                            ' keyed by SyraVik_ID.
                                            xdocMessDB.Save(xdocMessDBfilename)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next

                        ' Totalms takes this message's stamp. Count starts at 1 and Period at 0.
                        Dim newrow As Integer = DataGridView1.Rows.Add(mess.can, mess.id, mess.data, 1, 0, mess.name, DateTime.Now.ToLongTimeString)
                        ' The stamp stored here is what changestrinrow subtracts from when this ID
                        ' arrives again.
                        DataGridView1.Rows(newrow).Cells("Totalms").Value = mess.interval
                    End If
                End If
                Catch
                End Try
            Next
        Catch
            ' An exception here drops the pending text, because LogStr was already cleared.
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Unsubscribes before disposing the timer and the hosted control, and resets the isViewMess
    ''' flag.
    ''' </summary>
    Private Sub frmMessages_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler evCAN.evLogMessage, AddressOf EventLogMessage
        TimerLog.Dispose()
        ctrlsendmes.Dispose()
        messbuffer.Clear()
        isViewMess = False
    End Sub

    ''' <summary>
    ''' Reads fixed positions: character 39 is the CAN digit, characters 2–9 the hex ID, characters
    ''' 13–35 the 23-character data field, and the last 5 characters the stamp. Any conversion error
    ''' returns Nothing.
    ''' </summary>
    Private Function strTomesstruct(str As String) As messtruct
        Dim mess As messtruct
        Dim CANitem As CANstruct
        Try

            mess = New messtruct
            mess.can = CByte(Mid(str, 39, 1))
            ' Combo index 0 passes every CAN. Any other index must equal the CAN digit, so index 2
            ' keeps only records with "2" at position 39.
            If TSCBCAN.SelectedIndex <> 0 Then
                If CDbl(mess.can) <> TSCBCAN.SelectedIndex Then
                    Return Nothing
                End If
            End If

            ' All entries are scanned without stopping. If no CANstr equals the record's CAN, id
            ' stays Nothing.
            For Each CANitem In CANlist
                If mess.can = CANitem.CANstr Then
                    If CANitem.SyraVikProtocol Then
                        ' Under SyraVik protocol the 8 hex digits are shifted right by 3 bits and
                        ' printed as upper-case hex without leading zeros. "12345678" becomes
                        ' "2468ACF".
                        mess.id = Convert.ToString(Convert.ToUInt32(Mid(str, 2, 8), 16) >> 3, 16).ToUpper
                    Else
                        ' Without the protocol flag, the eight hex characters are kept exactly as
                        ' received.
                        mess.id = Mid(str, 2, 8)
                    End If
                End If
            Next
            mess.data = Mid(str, 13, 23)
            mess.interval = Microsoft.VisualBasic.Right(str, 5)
            mess.time = DateTime.Now
            mess.count = 1
            Return mess
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' For each grid row whose ID equals mess.id, this updates data, time and count, and works out
    ''' the milliseconds since the last stamp. PeriodArray holds up to five such gaps joined by "|".
    ''' Period shows the average of the gaps stored before this one, or the gap itself when none
    ''' were stored.
    ''' </summary>
    Private Function changestrinrow(str As String) As messtruct
        Dim periodcount As Integer = 5 'количество записей времени для расчета периода
        Dim dblnow As Double
        Dim arr() As String
        Dim arrsum As Integer = 0
        Dim now As DateTime = DateTime.Now
        messexist = False
        For Each dgvrow As DataGridViewRow In DataGridView1.Rows
            If dgvrow.Cells("ID").Value = mess.id Then
                messexist = True
                Dim _time As DateTime = dgvrow.Cells("Time").Value
                dgvrow.Cells("Data").Value = mess.data
                dgvrow.Cells("Time").Value = mess.time
                dgvrow.Cells("Count").Value += 1
                ' Difference between the two stamps. Totalms holds the stamp of the previous
                ' record for this ID.
                dblnow = CInt(mess.interval) - CInt(dgvrow.Cells("Totalms").Value)
                ' Fixes the wrap at the minute boundary: 59950 then 00050 gives -59900, and adding
                ' 60000 gives 100 ms.
                If dblnow < 0 Then
                    dblnow += 60000
                End If
                ' The first gap for a row is stored as is and also shown as the period.
                If dgvrow.Cells("PeriodArray").Value = Nothing Then
                    dgvrow.Cells("PeriodArray").Value = dblnow
                ElseIf dgvrow.Cells("PeriodArray").Value.ToString = "" Then
                    dgvrow.Cells("PeriodArray").Value = dblnow
                Else
                    arr = dgvrow.Cells("PeriodArray").Value.ToString.Split("|")
                    For i = 0 To arr.Length - 1
                        arrsum += CInt(arr(i))
                    Next
                    ' With fewer than five gaps the new one is appended, so "100|110" becomes
                    ' "100|110|d" and Period shows 210/2 = 105.
                    If arr.Length < periodcount Then
                        dgvrow.Cells("PeriodArray").Value = dgvrow.Cells("PeriodArray").Value.ToString + "|" + dblnow.ToString
                    Else
                        ' With five gaps the oldest is dropped: "a|b|c|d|e" becomes "b|c|d|e|new".
                        dgvrow.Cells("PeriodArray").Value = ""
                        For i = 1 To arr.Length - 1
                            dgvrow.Cells("PeriodArray").Value = dgvrow.Cells("PeriodArray").Value.ToString + arr(i) + "|"
                        Next
                        dgvrow.Cells("PeriodArray").Value = dgvrow.Cells("PeriodArray").Value.ToString + dblnow.ToString
                    End If
                    ' Averages the array as it was before this update, so the newest gap first
                    ' counts on the next record.
                    dblnow = arrsum / arr.Length
                End If
                ' F0 rounds to whole milliseconds.
                dgvrow.Cells("Period").Value = dblnow.ToString("F0")
                ' Stores this stamp so the next record for the ID is measured from here.
                dgvrow.Cells("Totalms").Value = mess.interval
            End If
        Next
        Return mess
    End Function
    ''' <summary>
    ''' Stretches the split container and both grids to fill the form, and keeps the three
    ''' checkboxes 14 px apart near the right edge.
    ''' </summary>
    Private Sub frmMessages_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        SplitContainer1.Width = Me.Width - SplitContainer1.Left - 24
        SplitContainer1.Height = Me.Height - SplitContainer1.Top * 2
        ctrlsendmes.Width = SplitContainer1.Panel2.Width
        ctrlsendmes.Height = SplitContainer1.Panel2.Height
        ctrlsendmes.DataGridView1.Width = ctrlsendmes.Width
        ctrlsendmes.DataGridView1.Height = ctrlsendmes.Height
        DataGridView1.Width = SplitContainer1.Panel1.Width
        DataGridView1.Height = SplitContainer1.Panel1.Height
        ChB_AutoClose.Left = Me.Width - 65
        ChB_Transparent.Left = ChB_AutoClose.Left + 14
        ChB_OnTop.Left = ChB_Transparent.Left + 14
    End Sub
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        DataGridView1.Height = SplitContainer1.Panel1.Height
        ctrlsendmes.Height = SplitContainer1.Panel2.Height
        ctrlsendmes.DataGridView1.Height = ctrlsendmes.Height
    End Sub
    ''' <summary>
    ''' Flips the global isViewMess flag and TimerBuffer together and shows the matching stop or
    ''' play icon.
    ''' </summary>
    Private Sub TSBStartStop_Click(sender As Object, e As EventArgs) Handles TSBStartStop.Click
        isViewMess = Not isViewMess
        TimerBuffer.Enabled = Not TimerBuffer.Enabled
        If isViewMess Then
            TimerBuffer.Start()
            TSBStartStop.Image = My.Resources.StopHS
        Else
            TimerBuffer.Stop()
            TSBStartStop.Image = My.Resources.PlayHS
        End If
    End Sub
    ''' <summary>
    ''' Adds a default send row: state "&gt;", CAN "1", ID FFFFFFFF, zero data and period 100. With
    ''' Ctrl held, a copy of the current row is inserted below it instead.
    ''' </summary>
    Private Sub TSBAddMessageRow_Click(sender As Object, e As EventArgs) Handles TSBAddMessageRow.Click
        If IsNothing(ctrlsendmes.DataGridView1.CurrentRow) Then
            ctrlsendmes.DataGridView1.Rows.Add(">", "1", "FFFFFFFF", "00 00 00 00 00 00 00 00", "100", "", False, False)
        Else
            If My.Computer.Keyboard.CtrlKeyDown Then
                Dim newcloned As DataGridViewRow = CType(ctrlsendmes.DataGridView1.CurrentRow.Clone, DataGridViewRow)
                ' Copies each value into the cloned row so the copy shows the same contents as the
                ' source.
                For i = 0 To newcloned.Cells.Count - 1
                    newcloned.Cells(i).Value = ctrlsendmes.DataGridView1.CurrentRow.Cells(i).Value
                Next
                ctrlsendmes.DataGridView1.Rows.Insert(ctrlsendmes.DataGridView1.CurrentRow.Index + 1, newcloned)
            Else
                ctrlsendmes.DataGridView1.Rows.Insert(ctrlsendmes.DataGridView1.CurrentRow.Index + 1, ">", "1", "FFFFFFFF", "00 00 00 00 00 00 00 00", "100", "", False, False)
            End If
        End If
    End Sub
    Private Sub TSBDeleteMessageRow_Click(sender As Object, e As EventArgs) Handles TSBDeleteMessageRow.Click
        If ctrlsendmes.DataGridView1.Rows.Count < 1 Then Exit Sub
        ctrlsendmes.deleterow(ctrlsendmes.DataGridView1.CurrentRow.Index)
    End Sub
    Private Sub TSBOpenMsgForm_Click(sender As Object, e As EventArgs) Handles TSBOpenMsgForm.Click

        ' Opens frmSendMessage filled from the current send row, including its four Boolean
        ' columns.
        If ctrlsendmes.DataGridView1.Rows.Count < 1 Then Exit Sub
        Dim mCAN As String = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnCAN").Value.ToString
        Dim mID As String = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnID").Value.ToString
        Dim mDATA As String = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnData").Value.ToString
        Dim mPeriod As String = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnPeriod").Value.ToString
        Dim mName As String = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnName").Value.ToString
        Dim mGate As Boolean = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnGate").Value
        Dim mCANProtocol As Boolean = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnCANProtocol").Value
        Dim mGate2 As Boolean = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnGate2").Value
        Dim mPriority As Boolean = ctrlsendmes.DataGridView1.CurrentRow.Cells("ColumnPriority").Value
        Dim frm As New frmSendMessage(mCAN, mID, mDATA, mPeriod, mName, mGate, mGate2, mPriority, mCANProtocol, True, True)
        frm.Show()
    End Sub
    ''' <summary>
    ''' Deletes any existing file first and ignores a failure, such as the file not existing. It
    ''' then writes one line per row, with each cell's displayed value followed by a backslash.
    ''' </summary>
    Private Sub TSBSaveMessageList_Click(sender As Object, e As EventArgs) Handles TSBSaveMessageList.Click
        SaveFileDialog1.Filter = "Messages list files (*.imess)|*.imess"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                Kill(SaveFileDialog1.FileName)
            Catch _ex As Exception
            End Try

            Try
                Dim sw As New StreamWriter(SaveFileDialog1.FileName)
                For Each dgvrow As DataGridViewRow In ctrlsendmes.DataGridView1.Rows
                    ' Writing stops at the first row whose first cell is empty.
                    If dgvrow.Cells(0).Value = Nothing Then Exit For
                    For Each dgvcell As DataGridViewCell In dgvrow.Cells
                        sw.Write(dgvcell.EditedFormattedValue.ToString + CStr(splitchar))
                    Next
                    sw.WriteLine()
                Next
                sw.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends the file's rows to the send list without clearing it first. Each field fills the
    ''' cell at the same position, and empty fields keep the defaults of the new row.
    ''' </summary>
    Private Sub TSBOpenMessageList_Click(sender As Object, e As EventArgs) Handles TSBOpenMessageList.Click
        OpenFileDialog1.Filter = "Messages list files (*.imess)|*.imess"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Len(OpenFileDialog1.FileName) <= 0 Then Exit Sub

            Try
                Using sr As New StreamReader(OpenFileDialog1.FileName)
                    Dim s As String

                    Do
                        s = sr.ReadLine()
                        ' Comparing a String to Nothing treats Nothing as "", so a blank line also
                        ' ends loading, as does the end of the file.
                        If s = Nothing Then Exit Do
                        ' Drops the trailing separator written by the save routine.
                        s = s.Remove(s.Length - 1, 1)
                        Dim bstrarr() As String = Split(s, CStr(splitchar))
                        Dim dgvcellcounter As Integer = 0
                        ctrlsendmes.DataGridView1.Rows.Add(">", "1", "FFFFFFFF", "00 00 00 00 00 00 00 00", "100", "", False, False)
                        Dim currentgrid As Integer = ctrlsendmes.DataGridView1.Rows.Count - 1
                        For Each _str As String In Split(s, CStr(splitchar))
                            ' The first field is always replaced by ">" with a red background,
                            ' whatever state was saved.
                            If dgvcellcounter = 0 Then
                                ctrlsendmes.DataGridView1.Rows(currentgrid).Cells(dgvcellcounter).Value = ">"
                                ctrlsendmes.DataGridView1.Rows(currentgrid).Cells(dgvcellcounter).Style.BackColor = Color.Red
                                dgvcellcounter += 1
                            Else
                                If _str = "" Then : dgvcellcounter += 1 : Else : ctrlsendmes.DataGridView1.Rows(currentgrid).Cells(dgvcellcounter).Value = _str : dgvcellcounter += 1 : End If
                            End If
                        Next
                    Loop Until s Is Nothing
                    sr.Close()
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The combo item is read as milliseconds for TimerLog and passed on through intervalchanged.
    ''' </summary>
    Sub TSCBInterval_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TSCBInterval.SelectedIndexChanged
        TimerLog.Interval = CDbl(TSCBInterval.SelectedItem)
        RaiseEvent intervalchanged(CInt(TimerLog.Interval))
    End Sub
    ''' <summary>
    ''' Index 0 hides the two checkboxes. Any other choice shows them with the flags of the CANlist
    ''' entry whose CANstr equals the selected text. If setting CheckState changes a box, its
    ''' CheckedChanged handler runs and saves xdocDB.
    ''' </summary>
    Private Sub TSCBCAN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TSCBCAN.SelectedIndexChanged
        If TSCBCAN.SelectedIndex > 0 Then

            ChBCANbyProtocol.Visible = True
            ChBSAE1939.Visible = True
            For Each can_el In CANlist
                If TSCBCAN.SelectedItem.ToString = can_el.CANstr Then
                    If can_el.SyraVikProtocol Then ChBCANbyProtocol.CheckState = System.Windows.Forms.CheckState.Checked Else ChBCANbyProtocol.CheckState = System.Windows.Forms.CheckState.Unchecked
                    If can_el.SAE1939 Then ChBSAE1939.CheckState = System.Windows.Forms.CheckState.Checked Else ChBSAE1939.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
            Next
        Else
            ChBCANbyProtocol.Visible = False
            ChBSAE1939.Visible = False
        End If
    End Sub
    Private Sub TSBClear_Click(sender As Object, e As EventArgs) Handles TSBClear.Click
        ClearLogGrid()
    End Sub
    ''' <summary>
    ''' Runs the control's content-click handler on cell 0 of every row whose first cell reads "||",
    ''' the same as clicking each one.
    ''' </summary>
    Private Sub TSBStopAllSendMess_Click(sender As Object, e As EventArgs) Handles TSBStopAllSendMess.Click
        Dim e1 As DataGridViewCellEventArgs
        For i = 0 To ctrlsendmes.DataGridView1.Rows.Count - 1
            If ctrlsendmes.DataGridView1.Rows(i).Cells(0).Value.ToString <> "||" Then Continue For
            e1 = New DataGridViewCellEventArgs(0, i)
            ctrlsendmes.DataGridView1_CellContentClick(New Object(), e1)
        Next

    End Sub
    ''' <summary>
    ''' Does the same for rows whose first cell reads "&gt;".
    ''' </summary>
    Private Sub TSBStartAllSendMess_Click(sender As Object, e As EventArgs) Handles TSBStartAllSendMess.Click
        Dim e1 As DataGridViewCellEventArgs
        For i = 0 To ctrlsendmes.DataGridView1.Rows.Count - 1
            If ctrlsendmes.DataGridView1.Rows(i).Cells(0).Value.ToString <> ">" Then Continue For
            e1 = New DataGridViewCellEventArgs(0, i)
            ctrlsendmes.DataGridView1_CellContentClick(New Object(), e1)
        Next
    End Sub
    ''' <summary>
    ''' Removes the current row before the one above it, because removing the row at i_row does not
    ''' shift i_row-1. The two rows are then inserted back in swapped order and the moved row is
    ''' selected.
    ''' </summary>
    Private Sub TSBMessUp_Click(sender As Object, e As EventArgs) Handles TSBMessUp.Click
        Dim i_row As Integer = ctrlsendmes.DataGridView1.CurrentRow.Index
        If i_row <= 0 Then Exit Sub
        Dim dgvr1, dgvr2 As DataGridViewRow
        dgvr1 = ctrlsendmes.DataGridView1.CurrentRow
        dgvr2 = ctrlsendmes.DataGridView1.Rows(i_row - 1)
        ctrlsendmes.DataGridView1.Rows.Remove(ctrlsendmes.DataGridView1.CurrentRow)
        ctrlsendmes.DataGridView1.Rows.Remove(ctrlsendmes.DataGridView1.Rows(i_row - 1))
        ctrlsendmes.DataGridView1.Rows.Insert(i_row - 1, dgvr1)
        ctrlsendmes.DataGridView1.Rows.Insert(i_row, dgvr2)
        ctrlsendmes.DataGridView1.ClearSelection()
        ctrlsendmes.DataGridView1.CurrentCell = ctrlsendmes.DataGridView1.Rows(i_row - 1).Cells(0)
        ctrlsendmes.DataGridView1.Rows(i_row - 1).Selected = True
    End Sub
    ''' <summary>
    ''' Removes the lower row first so that i_row still points at the current row. The two rows are
    ''' then inserted back in swapped order and the moved row is selected.
    ''' </summary>
    Private Sub TSBMessDown_Click(sender As Object, e As EventArgs) Handles TSBMessDown.Click
        Dim i_row As Integer = ctrlsendmes.DataGridView1.CurrentRow.Index
        If i_row >= ctrlsendmes.DataGridView1.Rows.Count - 1 Then Exit Sub
        Dim dgvr1, dgvr2 As DataGridViewRow
        dgvr1 = ctrlsendmes.DataGridView1.CurrentRow
        dgvr2 = ctrlsendmes.DataGridView1.Rows(i_row + 1)

        ctrlsendmes.DataGridView1.Rows.Remove(ctrlsendmes.DataGridView1.Rows(i_row + 1))
        ctrlsendmes.DataGridView1.Rows.Remove(ctrlsendmes.DataGridView1.CurrentRow)
        ctrlsendmes.DataGridView1.Rows.Insert(i_row, dgvr2)
        ctrlsendmes.DataGridView1.Rows.Insert(i_row + 1, dgvr1)
        ctrlsendmes.DataGridView1.ClearSelection()
        ctrlsendmes.DataGridView1.CurrentCell = ctrlsendmes.DataGridView1.Rows(i_row + 1).Cells(0)
        ctrlsendmes.DataGridView1.Rows(i_row + 1).Selected = True
    End Sub
    ''' <summary>
    ''' Restarts TimerLog in case the row limit stopped it.
    ''' </summary>
    Private Sub ClearLogGrid()
        DataGridView1.Rows.Clear()
        TimerLog.Start()
    End Sub
    Private Sub TimerBuffer_Tick(sender As Object, e As EventArgs) Handles TimerBuffer.Tick
    End Sub
    ''' <summary>
    ''' Adds mess to messbuffer when no buffered entry has the same ID; the search stops at the
    ''' first matching ID.
    ''' </summary>
    Private Sub FillMessBuff()
        Dim now As DateTime = DateTime.Now
        Dim interval As Integer
        Dim messexist As Boolean = False
        For Each _mess As messtruct In messbuffer
            If _mess.id = mess.id Then
                interval = CInt((mess.time - _mess.time).TotalMilliseconds)

                messexist = True
                _mess.data = mess.data
                _mess.time = mess.time
                _mess.count += 1
                _mess.interval = interval.ToString
                Exit For
            End If
        Next

        If Not messexist Then messbuffer.Add(mess)
    End Sub
    ''' <summary>
    ''' Writes each buffered entry into the log row with the same ID, or adds a row with count 1 and
    ''' period 0.
    ''' </summary>
    Private Sub MessBuffToGrid()
        Dim now As DateTime = DateTime.Now
        Dim messexist As Boolean = False
        For Each _mess As messtruct In messbuffer
            For Each row As DataGridViewRow In DataGridView1.Rows
                If row.Cells("ID").Value = _mess.id Then
                    messexist = True
                    Dim _time As Object = row.Cells("Time").Value
                    row.Cells("Data").Value = _mess.data
                    row.Cells("Time").Value = _mess.time
                    row.Cells("Count").Value = _mess.count
                    row.Cells("Period").Value = _mess.interval
                    Exit For
                End If
            Next
            If Not messexist Then
                DataGridView1.Rows.Add(_mess.can, _mess.id, _mess.data, 1, 0, "", DateTime.Now.ToLongTimeString, 0)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keeps the window above others while checked and switches the glyph to match.
    ''' </summary>
    Private Sub ChB_OnTop_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_OnTop.CheckedChanged
        If ChB_OnTop.Checked = True Then
            ChB_OnTop.Text = "¤"
        Else
            ChB_OnTop.Text = "/"
        End If
        TopMost = sender.Checked
    End Sub
    ''' <summary>
    ''' Uses the shared appOpacity value while checked, and full opacity otherwise.
    ''' </summary>
    Private Sub ChB_Transparent_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_Transparent.CheckedChanged
        Dim appdouble As Double
        If ChB_Transparent.Checked = True Then
            appdouble = appOpacity
        Else
            appdouble = 1
        End If
        Opacity = appdouble
    End Sub
    Private Sub ChB_AutoClose_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_AutoClose.CheckedChanged

    End Sub

    ''' <summary>
    ''' Only the ID column (index 1) sorts, using IDCompare, and each click reverses the direction.
    ''' </summary>
    Private Sub DataGridView1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        Dim colindex As Integer = e.ColumnIndex
        Select Case colindex
            Case 1
                If idsortorder Then
                    DataGridView1.Sort(New IDCompare(SortOrder.Ascending, 1))
                Else
                    DataGridView1.Sort(New IDCompare(SortOrder.Descending, 1))
                End If
                idsortorder = Not idsortorder
        End Select
    End Sub
    ''' <summary>
    ''' Width carries the smallest working-area height and Height the largest; Load uses only
    ''' Height.
    ''' </summary>
    Private Function CheckScreensResolutions() As Size
        Dim minheight As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Size.Height
        Dim maxheigth As Integer = 0
        For Each _screen In System.Windows.Forms.Screen.AllScreens()
            If _screen.WorkingArea.Size.Height > maxheigth Then maxheigth = _screen.WorkingArea.Size.Height
            If _screen.WorkingArea.Size.Height < minheight Then minheight = _screen.WorkingArea.Size.Height
        Next
        Return New Size(minheight, maxheigth)
    End Function
    ''' <summary>
    ''' Opens frmSendMessage filled from the current log row, using Info as the name and False for
    ''' all four flags.
    ''' </summary>
    Private Sub DataGridView1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        If DataGridView1.Rows.Count < 1 Then Exit Sub
        If Not e.RowIndex >= 0 Then Exit Sub
        Dim mCAN As String = DataGridView1.CurrentRow.Cells("CAN").Value.ToString
        Dim mID As String = DataGridView1.CurrentRow.Cells("ID").Value.ToString
        Dim mDATA As String = DataGridView1.CurrentRow.Cells("Data").Value.ToString
        Dim mPeriod As String = DataGridView1.CurrentRow.Cells("Period").Value.ToString
        Dim mName As String = DataGridView1.CurrentRow.Cells("Info").Value.ToString
        Dim mGate As Boolean = False
        Dim mCANProtocol As Boolean = False
        Dim mGate2 As Boolean = False
        Dim mPriority As Boolean = False
        Dim frm As New frmSendMessage(mCAN, mID, mDATA, mPeriod, mName, mGate, mGate2, mPriority, mCANProtocol, False, True)
        frm.Show()
    End Sub

    ''' <summary>
    ''' Fills ColumnName of each send row from xdocMessDB; rows with no match keep their name.
    ''' </summary>
    Private Sub TSBUpdateInfo_Click(sender As Object, e As EventArgs) Handles TSBUpdateInfo.Click
        For Each dgvr As DataGridViewRow In ctrlsendmes.DataGridView1.Rows
            For Each xEl As XElement In xdocMessDB.Element("Table").Element("Message").Elements("Element")
                ' A send row takes the name of the first database element whose SyraVik_ID or
                ' SAE_ID equals its ID.
                If xEl.Elements("SyraVik_ID").Value.ToString = dgvr.Cells("ColumnID").Value.ToString Or dgvr.Cells("ColumnID").Value.ToString = xEl.Elements("SAE_ID").Value.ToString Then
                    dgvr.Cells("ColumnName").Value = xEl.Elements("Name").Value.ToString
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Compares four characters of the ID with PGN_HEX: the last six, then the first four of those.
    ''' "18FEF100" gives "FEF1". Returns "" when nothing matches.
    ''' </summary>
    Private Function FindPGNName(ID As String) As String
        For Each xPGNEl As XElement In xdocPGNDB.Element("Table").Element("Message").Elements("Element")
            If xPGNEl.Elements("PGN_HEX").Value.ToString = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(ID, 6), 4) Then Return xPGNEl.Elements("Name").Value.ToString
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Called before a mapping is appended, so each SyraVik_ID is written only once.
    ''' </summary>
    Private Function CheckExistingMessInDB(ID As String) As Boolean
        For Each xEl As XElement In xdocMessDB.Element("Table").Element("Message").Elements("Element")
            ' Only SyraVik_ID is checked; a matching SAE_ID does not count as existing.
            If xEl.Elements("SyraVik_ID").Value.ToString = ID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' For Each over a list of structures gives a copy, so the assignment below only feeds the XML
    ''' write. LoadSettings then rebuilds CANlist from the saved document. The Boolean is stored as
    ''' "True"/"False" text, which LoadSettings converts back.
    ''' </summary>
    Private Sub ChBCANbyProtocol_CheckedChanged(sender As Object, e As EventArgs) Handles ChBCANbyProtocol.CheckedChanged
        For Each CANitem In CANlist
            If TSCBCAN.SelectedItem.ToString = CANitem.CANstr Then
                CANitem.SyraVikProtocol = ChBCANbyProtocol.Checked
                For Each xEl As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                    If TSCBCAN.SelectedItem.ToString = xEl.Elements("ID_CAN").Value Then xEl.Elements("CAN_byProtocol").Value = CANitem.SyraVikProtocol : Exit For
                Next
                xdocDB.Save(xdocDBfilename)
                Exit For
            End If
        Next
        LoadSettings()
    End Sub

    ''' <summary>
    ''' Same flow as the protocol checkbox, for the CAN_SAE1939 flag.
    ''' </summary>
    Private Sub ChBSAE1939_CheckedChanged(sender As Object, e As EventArgs) Handles ChBSAE1939.CheckedChanged
        For Each CANitem In CANlist
            If TSCBCAN.SelectedItem.ToString = CANitem.CANstr Then
                CANitem.SAE1939 = ChBSAE1939.Checked
                For Each xEl As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                    If TSCBCAN.SelectedItem.ToString = xEl.Elements("ID_CAN").Value Then xEl.Elements("CAN_SAE1939").Value = CANitem.SAE1939 : Exit For
                Next
                xdocDB.Save(xdocDBfilename)
                Exit For
            End If
        Next
        LoadSettings()
    End Sub
End Class
