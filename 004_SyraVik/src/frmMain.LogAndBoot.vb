' Gathers the main form's handlers for programming, the message log, node firmware loading and the
' bus-load strip, all sharing module-level state such as g_can, arrCAN and the XML tables xdocDB
' and xdoc. Log text reaches the list in two steps: EventLogMessage filters each line and appends
' it to LogStr under LogStrLock, and TimerLog_Elapsed later swaps the buffer out and adds its
' lines to ListBox_LOG on the form's thread. LogMessage_Filter_Prepare must run before filtered
' logging, because it fills the per-node Filter_OBJ arrays and starts TimerLog. Boot progress
' callbacks check channel and node, then use BeginInvoke to run their _OK counterparts, which find
' the node's row by its hex prefix and rewrite the row text. BOOT_LoadGroupNND only sets up the
' node range and counters and starts TimerMultiLoadAPP.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports Newtonsoft
Imports SyraVik.modCC01
Imports SyraVik.modOBJ
Imports SyraVik.clsNND
Imports SyraVik.modCAN
Imports SyraVik.frmMain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Click Event"
    ''' <summary>
    ''' When an external flash utility path is configured it is launched and the method returns at
    ''' once; otherwise programming runs in-process and blocks until SMART_PRG_APP_NND returns.
    ''' </summary>
    Private Sub Button_PrgProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PrgProg.Click
        If g_FLASHUtil <> "" Then
            Dim proc As New Process
            ' Any Process event handlers are marshalled to this form's thread.
            proc.SynchronizingObject = Me
            proc.StartInfo.FileName = g_FLASHUtil
            proc.Start()
        Else
            ' Both busy flags are raised before the synchronous programming call and lowered after
            ' it, so they cover the whole operation.
            can_busy = True
            isBusy = True
            Call SMART_PRG_APP_NND(g_XAF.NND, "")
            isBusy = False
            can_busy = False
        End If
    End Sub
    Private Sub TestProsedure()
    End Sub

    ''' <summary>
    ''' Sends one 8-byte frame with only the first data byte set, then keeps waiting while the reply
    ''' check returns _WARNING.
    ''' </summary>
    Private Sub MenuItem_Mess_Send_FirmwareUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Mess_Send_FirmwareUpgrade.Click
        Dim ID As Long
        Dim data(7) As Byte
        ID = g_id(&H10000)
        data(0) = &H38
        hwCAN.SendCanMsg(g_can, ID, 128, 1, data)

        ' Any result other than _WARNING ends the wait, and so does bTimeOut being set while
        ' WaitMessage keeps returning _WARNING.
        Do While evCAN.WaitMessage(ID, False, waitShort) = _WARNING
            If bTimeOut Then
                Exit Do
            End If
        Loop

    End Sub
    Private Sub Button_CAN_FORM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_CAN_FORM.Click
        Dim NewMDIChild As New frmCAN
        NewMDIChild.Enabled = True
        NewMDIChild.Show()
    End Sub
    Private Sub ComboBox_SelCAN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_SelCAN.SelectedIndexChanged
        ' Combo indexes start at 0 and channels at 1, so index 0 selects channel 1; with no
        ' selection (-1) g_can becomes 0.
        If Not CheckBox_AllCAN.Checked Then g_can = ComboBox_SelCAN.SelectedIndex + 1
    End Sub

#End Region
#Region "Click Event  from dsIDE"
    ''' <summary>
    ''' A double-click on the counter label resets both peak counters to zero.
    ''' </summary>
    Private Sub Label_MessCount_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_MessCount.DoubleClick
        peak_Tx = 0
        peak_Rx = 0
    End Sub
    Private Sub CheckBox_FiltrMess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_FiltrLOG.CheckedChanged
        isFiltrLOG = CheckBox_FiltrLOG.Checked
        GroupBox_FiltrMess.Enabled = isFiltrLOG
    End Sub
    ''' <summary>
    ''' The tooltip shows the selected log line only while fewer than 20 messages have been counted
    ''' in total; otherwise it is cleared.
    ''' </summary>
    Private Sub ListBox_Mess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_LOG.SelectedIndexChanged
        If ListBox_LOG.SelectedIndex = -1 Then
            ToolTip1.SetToolTip(ListBox_LOG, "")
            Exit Sub
        End If
        If mess_Tx + mess_Rx < 20 Then
            ToolTip1.SetToolTip(ListBox_LOG, ListBox_LOG.Items(ListBox_LOG.SelectedIndex))
        Else
            ToolTip1.SetToolTip(ListBox_LOG, "")
        End If
    End Sub
    Private Sub ListBox_Mess_Clear(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListBox_LOG.Items.Clear()
        ToolTip1.SetToolTip(ListBox_LOG, "")
    End Sub
    Private Sub ListBox_Mess_Save(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveFileDialog1.Filter = "log files (*.log)|*.log"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True


        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' FreeFile returns an unused file number for the VB file functions used below.
            Dim chnnl As Integer = FreeFile()
            Dim filename As String = SaveFileDialog1.FileName
            Dim strFILE As New StringBuilder("")
            For i As Integer = 0 To ListBox_LOG.Items.Count - 1
                ' Every log line is joined with CR LF into one string so the file is written in a
                ' single call.
                strFILE.Append(ListBox_LOG.Items(i) & vbCrLf)
            Next

            Try
                ' Errors from deleting the old file, for example when it does not exist yet, are
                ' ignored.
                Kill(filename)
            Catch ex As Exception
            End Try
            FileOpen(chnnl, filename, OpenMode.Output)

            ' Print writes the text as is, so the last line keeps its own CR LF and no extra line
            ' ending is added.
            Print(chnnl, strFILE.ToString)


            FileClose(chnnl)
            PrintMessage("Save file OK", "Black", False)
        Else
            PrintMessage("Cancel ...", "Black", False)
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the per-node log filter flags from the NND and OBJ tables in xdocDB, then starts
    ''' TimerLog, which drains the log buffer.
    ''' </summary>
    Private Sub LogMessage_Filter_Prepare()
        Dim can As Integer = 1
        Dim nnd As Integer = 0

        ' Filter_OBJ is reset to 128 False entries for channels 1-3 and nodes 0-254. Filter_NND is
        ' not reset here, and the loop below only sets it to True.
        While can < 4
            nnd = 0
            While nnd < 255
                arrCAN(can).arrNND(nnd).Filter_OBJ = New Boolean(127) {}
                nnd += 1
            End While
            can += 1
        End While

        ' The "NND_Filter" text is converted to Boolean, and the channel and node number strings
        ' are converted to integers for indexing arrCAN.
        For Each xel In xdocDB.Element("Table").Element("NND").Elements("Element")
            If xel.Elements("NND_Filter").Value Then
                can = xel.Elements("NND_CAN").Value
                nnd = xel.Elements("NND_Number").Value
                arrCAN(can).arrNND(nnd).Filter_NND = True
            End If
        Next

        ' For each object marked for filtering, the owning node record is found by ID_NND so the
        ' flag lands under that node's channel and number.
        For Each xel In xdocDB.Element("Table").Element("OBJ").Elements("Element")
            If xel.Elements("OBJ_Filter").Value Then
                Dim obj As Integer = xel.Elements("OBJ_Number").Value
                Dim id_nnd As Integer = xel.Elements("OBJ_NND").Value
                For Each xel2 In xdocDB.Element("Table").Element("NND").Elements("Element")
                    If xel2.Elements("ID_NND").Value = id_nnd Then
                        can = xel2.Elements("NND_CAN").Value
                        nnd = xel2.Elements("NND_Number").Value
                        Exit For
                    End If
                Next
                ' If no node record matches, can and nnd keep whatever values they last held; obj
                ' must be 0 to 127 because Filter_OBJ has 128 entries.
                arrCAN(can).arrNND(nnd).Filter_OBJ(obj) = True
            End If
        Next

        'Setup a Timer to refresh should detect a change.
        TimerLog.SynchronizingObject = Me
        TimerLog.Interval = 20
        TimerLog.AutoReset = True
        TimerLog.Start()

    End Sub

    ''' <summary>
    ''' Lines are parsed by fixed 1-based columns: column 39 holds the channel digit, column 8 one
    ''' hex digit compared with g_XAF.CRIS, columns 6-7 the node in hex ("1A" is node 26), column 2
    ''' must be "1" for object filtering, and columns 16-17 the object number in hex. Node and
    ''' object flags are always read from the g_can channel.
    ''' </summary>
    Private Sub EventLogMessage(ByVal _str As String)


        If isFiltrLOG Then
            If CheckBox_FiltrCAN.Checked Then
                If CByte(Mid(_str, 39, 1)) <> g_can Then Exit Sub
            End If
            If CheckBox_FiltrCRIS.Checked Then
                Dim cris_mid = CByte("&H" & Mid(_str, 8, 1))
                If cris_mid <> g_XAF.CRIS Then Exit Sub
            End If
            Dim cur_nnd As Byte = CByte("&H" & Mid(_str, 6, 2))
            If CheckBox_FiltrNND.Checked Then
                If Not arrCAN(g_can).arrNND(cur_nnd).Filter_NND Then Exit Sub
            End If
            If CheckBox_FiltrOBJ.Checked Then
                If Mid(_str, 2, 1) <> "1" Then Exit Sub
                If cur_nnd = _WARNING Then Exit Sub
                ' Objects above 127 are dropped before indexing, because Filter_OBJ only covers 0
                ' to 127.
                If CByte("&H" & Mid(_str, 16, 2)) > 127 Then Exit Sub
                If Not arrCAN(g_can).arrNND(cur_nnd).Filter_OBJ(CByte("&H" & Mid(_str, 16, 2))) Then
                    Exit Sub
                End If
            End If
        End If


        ' Once the list passes MAX_LOG_RECORDS the view checkbox is cleared, but the current line
        ' is still buffered below.
        If ListBox_LOG.Items.Count > MAX_LOG_RECORDS Then
            CheckBox_ViewMess.Checked = False
        End If
        ' Appending under the same lock the timer uses to read and reset LogStr means a line added
        ' during a drain is never lost; each entry ends with char_def.
        SyncLock LogStrLock
            LogStr = LogStr & _str & char_def
        End SyncLock

    End Sub


    Private ReadOnly LogStrLock As New Object

    ''' <summary>
    ''' Runs on the form's thread because LogMessage_Filter_Prepare sets
    ''' TimerLog.SynchronizingObject; the early Exit Sub inside SyncLock still releases the lock.
    ''' </summary>
    Private Sub TimerLog_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerLog.Elapsed
        If bDispose Then Exit Sub
        Dim lss As String()
        SyncLock LogStrLock
            If LogStr = "" Then Exit Sub
            ' Each entry ends with char_def, so Split leaves an empty last element: two buffered
            ' lines give three elements, and the loop below stops at UBound - 1 to skip it.
            lss = Split(LogStr, char_def)
            LogStr = ""
        End SyncLock

        ListBox_LOG.BeginUpdate()
        For i As Integer = 0 To UBound(lss) - 1
            ListBox_LOG.Items.Add(lss(i))
        Next
        ' Selecting the last item keeps the newest line in view.
        ListBox_LOG.SelectedIndex = ListBox_LOG.Items.Count - 1
        ListBox_LOG.EndUpdate()
    End Sub
#End Region
#Region "Click Event  from dsIDE"
    Private Sub ComboBox_ModelCheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ModelCheck.SelectedIndexChanged
        ' The selected index picks a single bit: index 0 gives 1 and index 3 gives 8.
        CheckListOBJ.CheckBitModelOBJ = 2 ^ ComboBox_ModelCheck.SelectedIndex
    End Sub
    ''' <summary>
    ''' A left click does nothing special; a right click sends a status event request for g_XAF.NND,
    ''' but only when a node row is selected.
    ''' </summary>
    Private Sub ComboBox_ModelCheck_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_ModelCheck.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
            Case Windows.Forms.MouseButtons.Right
                If CheckedListBox_NND.SelectedIndex = -1 Then
                Else
                    SendCanMsg_OBJ(g_can, messOBJ._Event, g_XAF.NND, _WARNING, 0, eventOBJ._nothing, typeOBJ._Status, 0, 0, &HFE, &HFF, 0)
                End If
        End Select
    End Sub

    Private Sub SetToolTip()
        ToolTip1.SetToolTip(ComboBox_ModelCheck, "Select OBJ check bit. Use right click to refresh current NND")
    End Sub
#End Region
#Region "Control"
    ''' <summary>
    ''' Resizes the panels after the splitter moves; the object list also gives up ControlOBJ's
    ''' height while that control is visible.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        CheckedListBox_NND.Height = SplitContainer1.Panel1.Height
        TabControl1.Height = SplitContainer1.Panel2.Height + 4
        If ControlOBJ.Visible Then
            CheckListOBJ.Height = TabControl1.ClientSize.Height - ComboBox_ModelCheck.Height - ControlOBJ.Height - fix_height
        Else
            CheckListOBJ.Height = TabControl1.ClientSize.Height - ComboBox_ModelCheck.Height - fix_height
        End If
        ListBox_LOG.Height = TabControl1.ClientSize.Height - ListBox_LOG.Top - fix_height
        ctrlsendmes.Height = SplitContainer1.Panel2.Height - 41
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Sizes the top panel to fit the node list, using check_nnd_min_lines rows when the list has
    ''' fewer items.
    ''' </summary>
    Private Sub SplitContainer1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim line As Integer = CheckedListBox_NND.Items.Count
        If line < check_nnd_min_lines Then
            line = check_nnd_min_lines
        End If

        SplitContainer1.SplitterDistance = line * check_nnd_height + check_nnd_pix_fix
    End Sub
#End Region
#Region "Load Firmware NND"
    ''' <summary>
    ''' Ignores other channels, node 255 and nodes not marked isBooting; BeginInvoke queues the row
    ''' update on the list's thread, and errors from it are swallowed.
    ''' </summary>
    Private Sub nndBoot_StartBoot(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
        If _can <> g_can Then Exit Sub
        If _nnd = 255 Then Exit Sub
        If arrCAN(_can).arrNND(_nnd).isBooting Then
            Try
                CheckedListBox_NND.BeginInvoke(New nndBoot_StartBoot_SAFE(AddressOf nndBoot_StartBoot_OK), _can, _nnd, _max)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stores the boot size for this row, which nndBoot_Progress_OK later uses as the 100% value,
    ''' and marks the row "Load".
    ''' </summary>
    Private Sub nndBoot_StartBoot_OK(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
        Dim index As Integer = index_CheckedListBox_NND(_nnd)
        If index = -1 Then Exit Sub
        Try
            arrBootNND_max(index) = _max
            ' Right("0" & Hex(n), 2) always gives two digits, for example 5 becomes "05" and 26
            ' becomes "1A", which is the prefix index_CheckedListBox_NND parses back.
            CheckedListBox_NND.Items(index) = Microsoft.VisualBasic.Right("0" & Hex(_nnd), 2) & " - " & arrCAN(_can).arrNND(_nnd).Name & vbTab & "Load"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Progress is shown only for booting nodes whose name starts with "BOOT ".
    ''' </summary>
    Private Sub nndBoot_Progress(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
        If _can <> g_can Then Exit Sub
        If _nnd = 255 Then Exit Sub
        If arrCAN(_can).arrNND(_nnd).isBooting Then
            If Microsoft.VisualBasic.Left(arrCAN(_can).arrNND(_nnd).Name, 5) = "BOOT " Then
                Try
                    CheckedListBox_NND.BeginInvoke(New nndBoot_Progress_SAFE(AddressOf nndBoot_Progress_OK), _can, _nnd, _value)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    Private Sub nndBoot_Progress_OK(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
        Dim index As Integer = index_CheckedListBox_NND(_nnd)
        If index = -1 Then Exit Sub
        Try
            ' Int truncates the percentage: a value of 150 with a stored maximum of 600 shows
            ' "25%".
            Dim percent_val = vbTab & Int(_value / arrBootNND_max(index) * 100D) & "%"
            ' The selection handler is detached while the item is replaced so the text change does
            ' not run CheckedListBox_NND_SelectedIndexChanged, then it is attached again.
            RemoveHandler CheckedListBox_NND.SelectedIndexChanged, AddressOf CheckedListBox_NND_SelectedIndexChanged
            CheckedListBox_NND.Items(index) = Microsoft.VisualBasic.Right("0" & Hex(_nnd), 2) & " - " & arrCAN(_can).arrNND(_nnd).Name & percent_val
            AddHandler CheckedListBox_NND.SelectedIndexChanged, AddressOf CheckedListBox_NND_SelectedIndexChanged
        Catch ex As Exception
        End Try
    End Sub

    Private Sub nndBoot_Finish(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        If _can <> g_can Then Exit Sub
        If _nnd = 255 Then Exit Sub
        If arrCAN(_can).arrNND(_nnd).isBooting Then
            Try
                CheckedListBox_NND.BeginInvoke(New nndBoot_Finish_SAFE(AddressOf nndBoot_Finish_OK), _can, _nnd, _mess)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub nndBoot_Finish_OK(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        Dim index As Integer = index_CheckedListBox_NND(_nnd)
        If index = -1 Then Exit Sub
        Try
            Dim status = ""
            ' InStr returns a nonzero position when the result text contains
            ' BOOT_MESSAGE_RESULT_OK, which gives "OK"; any other message gives "Err".
            If InStr(_mess, BOOT_MESSAGE_RESULT_OK) Then
                status = vbTab & "OK"
            Else
                status = vbTab & "Err"
            End If
            CheckedListBox_NND.Items(index) = Microsoft.VisualBasic.Right("0" & Hex(_nnd), 2) & " - " & arrCAN(_can).arrNND(_nnd).Name & status
            ' Finishing a boot also clears not_correct_nnd.isBooting and resets
            ' autocorrect_timeout.
            not_correct_nnd.isBooting = False : autocorrect_timeout = 0


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other boot callbacks, this one is forwarded whether or not the node is marked
    ''' isBooting.
    ''' </summary>
    Private Sub nndBoot_Message(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        If _can <> g_can Then Exit Sub
        If _nnd = 255 Then Exit Sub
        Try
            CheckedListBox_NND.BeginInvoke(New nndBoot_Message_SAFE(AddressOf nndBoot_Message_OK), _can, _nnd, _mess)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub nndBoot_Message_OK(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        Dim index As Integer = index_CheckedListBox_NND(_nnd)
    End Sub
    ''' <summary>
    ''' Parses the first two characters of each row as hex and returns the first row whose node
    ''' matches, or -1 when no row does.
    ''' </summary>
    Private Function index_CheckedListBox_NND(ByVal _nnd As Integer) As Integer
        For x As Integer = 0 To CheckedListBox_NND.Items.Count - 1
            If _nnd = CByte("&H" & Microsoft.VisualBasic.Left(CStr(CheckedListBox_NND.Items(x)), 2)) Then Return x
        Next
        Return -1
    End Function

    Private Sub CheckBox_KeepBoot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_KeepBoot.CheckedChanged
        keepBootAllNND = CheckBox_KeepBoot.Checked
    End Sub

    Private Sub Button_LoadAllNND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LoadAllNND.Click
        'new - dir chendler
        checkNNDdirExists()
        checkAllNND()
        BOOT_LoadGroupNND(True)
    End Sub
    Private Sub Button_LoadCheckedNND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LoadCheckedNND.Click
        'new - dir chendler
        checkNNDdirExists()
        BOOT_LoadGroupNND(False)
    End Sub
    Private Sub Button_LoadSelectNND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LoadSelectNND.Click
        'new - dir chendler
        checkNNDdirExists()
        If CheckedListBox_NND.SelectedIndex = -1 Then Exit Sub
        BOOT_LoadGroupNND(True, CheckedListBox_NND.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Ignored when the list is empty or a multi-load is already running. A given _index limits the
    ''' run to that one row: index 4 gives currentNND 4 and nndcount 5.
    ''' </summary>
    Private Sub BOOT_LoadGroupNND(ByVal _all As Boolean, Optional ByVal _index As Integer = -1)
        If CheckedListBox_NND.Items.Count = 0 Then Exit Sub
        If TimerMultiLoadAPP.Enabled Then Exit Sub
        currentNND = 0
        loadallnnd = _all
        nndcount = CheckedListBox_NND.Items.Count
        If _index <> -1 Then
            currentNND = _index
            nndcount = currentNND + 1
        End If
        MLcounter = 0

        multiloadfails = 0
        Button_StopMultiLoad.Enabled = True
        TimerMultiLoadAPP.Enabled = True
        TimerMultiLoadAPP.Start()

    End Sub


#Region "New Flash"
    ''' <summary>
    ''' Marks the node to return to its application and keep boot, then sends one frame on its
    ''' channel with the node number in byte 0; the Static buffer is reused across calls, and its
    ''' other bytes are never written here.
    ''' </summary>
    Private Function GoBoot(ByVal bootINFO As BOOT_INFO_STRUCT) As Boolean
        Try
            Static bq(7) As Byte
            Dim tmpID As Integer

            arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).ReturnAPP = True
            arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).KeepBoot = True

            tmpID = set_ID(&H3FE000, _ME, &HFF)
            bq(0) = bootINFO.NND

            hwCAN.SendCanMsg(bootINFO.CAN, tmpID, 128, 1, bq)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the application offset and size from the node's PROG record, finds the hex file under
    ''' the configured Path_NND folder, and writes the found path back into xdocDB. Returns False
    ''' for a missing folder setting, a missing file or any exception.
    ''' </summary>
    Friend Function PrepareBootInfo(ByVal nnd As Byte, ByVal can As Byte, ByRef bootINFO As BOOT_INFO_STRUCT) As Boolean
        Try
            Dim idProg As Integer
            For Each xel In xdocDB.Element("Table").Element("NND").Elements("Element")
                If xel.Elements("NND_Number").Value = CStr(nnd) Then
                    idProg = xel.Elements("ID_NND").Value
                    For Each xel2 In xdocDB.Element("Table").Element("PROG").Elements("Element")
                        If xel2.Elements("ID_PROG").Value = xel.Elements("NND_PROG").Value Then
                            ' Val returns 0 for text that does not start with a number, so a
                            ' malformed entry gives a zero offset or size.
                            bootINFO.APP.offset = Val(xel2.Elements("PROG_AdrStartAPP").Value)
                            bootINFO.APP.size = Val(xel2.Elements("PROG_SizeAPP").Value)
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next

            ' The startup folder is used unless the settings table has a Path_NND entry.
            Dim ss As String = Application.StartupPath
            For Each xel In xdoc.Element("Table").Elements("Element")
                Dim ItemName = xel.Element("Name").Value
                Select Case ItemName
                    Case "Path_NND"
                        ss = xel.Element("Value").Value
                End Select
            Next

            If ss.Length < 2 Then Return False

            ' The node number goes into the file search as two upper-case hex digits, e.g. 26 becomes
            ' "1A" and 3 becomes "03".
            bootINFO.APP.pathHex = findpathNND(ss, byteHEX(nnd))
            ' The found path is saved to the database file before it is checked for existence.
            For Each xel In xdocDB.Element("Table").Element("NND").Elements("Element")
                If xel.Elements("NND_Number").Value = CStr(nnd) Then
                    xel.Elements("NND_PathAPP").Value = bootINFO.APP.pathHex
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next

            If Not (File.Exists(bootINFO.APP.pathHex)) Then
                ' When the file is missing, pathHex is left as the search pattern, for example
                ' folder\*1A.hex, before returning False.
                bootINFO.APP.pathHex = ss & "\*" & byteHEX(nnd) & ".hex"
                Return False
            End If

            ' Offsets above &HFFFFFF, the largest 24-bit value, set the remap flag.
            If bootINFO.APP.offset > &HFFFFFF Then bootINFO.APP.remap = True

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function
#End Region
#End Region
#Region "Event from Controls"
    Public Property IsInitialized() As Boolean
        Get
            Return m_fIsInitialized
        End Get

        Set(ByVal Value As Boolean)
            m_fIsInitialized = Value
        End Set
    End Property
#End Region
#Region "Bus Busy View "
    ''' <summary>
    ''' Places the bus-load strip just above the status strip. The ReDim bound width_area * 3 gives
    ''' each sample array one more element than the strip is wide in pixels.
    ''' </summary>
    Public Sub BusBusyView_Init()
        bbvDY = ClientSize.Height - StatusStrip1.Height - 1
        bbvY = bbvDY - bbvHeight
        ReDim bbvArrRx(width_area * 3)
        ReDim bbvArrTx(width_area * 3)
        bbvRange = New Rectangle(New Point(0, bbvY), New Drawing.Size(width_area * 3, bbvHeight))
        tbxRange = New Rectangle(New Point(0, -toolBar1.Height), New Drawing.Size(width_area * 3, toolBar1.Height))
    End Sub
    ''' <summary>
    ''' Adds one sample per call to a ring buffer that wraps at width_area * 3; shifting right by 5
    ''' divides the counts by 32, so 100 received messages store 3, and bbvMover cycles from 0 to
    ''' bbvGridW - 1.
    ''' </summary>
    Public Sub BusBusyView_Refresh()
        bbvMover += 1
        If bbvMover >= bbvGridW Then bbvMover = 0
        bbvArrRx(bbvID) = mess_Rx >> 5
        bbvArrTx(bbvID) = mess_Tx >> 5
        bbvID += 1
        If bbvID = width_area * 3 Then bbvID = 0

        Me.Invalidate()
    End Sub

#End Region

End Class
