' Handles the boot and object-table actions for the node this form shows: the pair mCAN/mNND, with
' bootINFO for firmware work. The boot buttons send CAN frames to switch the node between
' application and boot mode or to restart it. The nndBoot_* callbacks drop events for other
' channels or nodes, then drive the progress bar and status label, marshalling text to the UI
' thread. Object save and load walk CheckListOBJ item by item, pausing with Wait between steps,
' and read or write a hex text file whose path is kept in the XML database xdocDB.
Imports System.Text
Imports System.Threading

Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

    '----- boot

    Private Sub btnGoBootAPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGoBootAPP.Click
        ' Static, so bytes a branch does not set keep their values from earlier clicks; only the
        ' first one or two bytes are sent, because of the length argument.
        Static bu(8 - 1) As Byte
        Dim u As Boolean = btnBootEvent.Text.Contains("INIT")
        ' The action is chosen by the button caption, so a caption that matches none of the three
        ' strings sends nothing.
        Select Case btnGoBootAPP.Text
            Case "Go APP"
                bu(0) = &H87 : bu(1) = &H2
                ' Sent on g_can to the id g_id_obj builds for the node, while the boot-mode frames
                ' below go out on bootINFO.CAN.
                hwCAN.SendCanMsg(g_can, g_id_obj(4194304, bootINFO.NND, _ME, Nothing), 128, 2, bu)
            Case "Go BOOT"
                ' Both node flags are set before the one-byte request carrying the node number
                ' goes out.
                arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).ReturnAPP = True
                arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).KeepBoot = True
                Dim m As Integer = set_ID(4186112, _ME, 255)
                bu(0) = bootINFO.NND
                hwCAN.SendCanMsg(bootINFO.CAN, m, 128, 1, bu)
            Case "Restart"
                ' Restart sends the same one-byte frame as Go BOOT without touching the node
                ' flags, then the same two-byte frame as Go APP.
                Dim m As Integer = set_ID(4186112, _ME, 255)
                bu(0) = bootINFO.NND
                hwCAN.SendCanMsg(bootINFO.CAN, m, 128, 1, bu)
                bu(0) = &H87 : bu(1) = &H2
                hwCAN.SendCanMsg(g_can, g_id_obj(4194304, bootINFO.NND, _ME, Nothing), 128, 2, bu)
            Case Else
        End Select
    End Sub
    Public Sub cmsBoot_BootUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only MCU "F040" is handled; for any other value nothing happens.
        Select Case bootINFO.MCU
            Case "F040"
                MaskedTextBox_BootVer.Text = ""
                BOOT_C51_UpdateBOOT(bootINFO, enumBootMethod._DirectFlash)
        End Select
    End Sub
    Public Sub cmsAPP_SaveAsFile(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A 4194304-byte buffer is made on each call; the reassignment at the end lets it go.
        Dim DataArray(4194304 - 1) As Byte
        Dim SizeData As Integer
        Dim cms As System.Windows.Forms.MenuItem = sender
        Select Case bootINFO.MCU
            Case "ARM7", "C_M3", "C_M4", "C_M7"
                ' cms.Index is the clicked menu item's position: ARM types handle only item 0
                ' (application hex), while F040 handles item 0 (application hex) and item 1 (boot
                ' update image).
                Select Case cms.Index
                    Case 0
                        SizeData = BOOT_ARM_HexToArray(DataArray, bootINFO.APP, True)
                End Select
            Case "F040"
                Select Case cms.Index
                    Case 0 :        SizeData = BOOT_C51_HexToArray(DataArray, bootINFO.APP, True)
                    Case 1 :        SizeData = BOOT_C51_ArrayUpdateBOOT(DataArray, bootINFO)
                End Select
        End Select
        ' A zero size means nothing was converted, which includes an MCU or index not matched
        ' above, so the dialog is skipped.
        If SizeData Then
            SaveFileDialog1.Filter = "BIN files (*.BIN)|*.BIN"
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.FileName = bootINFO.APP.nameBin
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' The old file is deleted first because WriteAllBytes is called with append
                    ' set; the error from a missing file is ignored.
                    Kill(SaveFileDialog1.FileName)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.WriteAllBytes(SaveFileDialog1.FileName, DataArray, True)
            End If
        End If
        DataArray = New Byte(0) {}
    End Sub
    Private Sub CheckBox_MakeCRC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_MakeCRC.CheckedChanged
        ' One checkbox sets the CRC flag for all three images together.
        bootINFO.APP.crc = CheckBox_MakeCRC.Checked
        bootINFO.BOOT.crc = CheckBox_MakeCRC.Checked
        bootINFO.DATA.crc = CheckBox_MakeCRC.Checked
    End Sub
    Private Sub TabControl_NND_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl_NND.SelectedIndexChanged
        ' When the register button is visible, a tab change marks registration as needed. The node
        ' is sent to boot unless its name's first four characters are "BOOT", and then all updates
        ' are enabled.
        If btnRegister.Visible = True Then
            needRegistration = True
            If Mid(arrCAN(mCAN).arrNND(mNND).Name, 1, 4) <> "BOOT" Then gotoBoot()
            AllowAllUpdate()
        End If
    End Sub
    Private Sub CheckBox_KeepBoot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbKeepBoot.CheckedChanged
        With arrCAN(mCAN).arrNND(mNND)
            .KeepBoot = chbKeepBoot.Checked
        End With
    End Sub
    '----------------------------------------------
    Private Sub nndBoot_StartBoot(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
        ' Boot events come for every node, so each handler drops those not meant for this form's
        ' channel and node; this lets several node forms be open at once.
        If _can <> mCAN Then Exit Sub
        If _nnd <> mNND Then Exit Sub

        ' These buttons stay disabled until nndBoot_Finish arrives for the same node.
        btnBootEvent.Enabled = False
        btnGoBootAPP.Enabled = False

        ' pb_max is kept because nndBoot_Progress sets Maximum again on every call.
        pb_max = _max
        ToolStripProgressBar_NND.Visible = True
        ToolStripProgressBar_NND.Minimum = 0
        ToolStripProgressBar_NND.Maximum = pb_max
        ToolStripProgressBar_NND.Style = (ProgressBarStyle.Continuous)
        ToolStripProgressBar_NND.Value = ToolStripProgressBar_NND.Minimum
        ToolStripStatusLabel_NND.Visible = True
        THREAD_ToolStripStatusLabel_NND_Text("")
        ' The start time is reset here so that the rate in nndBoot_Progress is an average from
        ' this point.
        _TimeStart = Now
        _Speed = 0
    End Sub
    Private Sub nndBoot_Progress(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
        If _can <> mCAN Then Exit Sub
        If _nnd <> mNND Then Exit Sub

        ToolStripProgressBar_NND.Visible = True
        ToolStripProgressBar_NND.Minimum = 0
        ToolStripProgressBar_NND.Maximum = pb_max

        ' A value above the maximum switches to marquee style instead of being assigned, since a
        ' ProgressBar Value outside Minimum..Maximum throws.
        If _value <= pb_max Then
            ToolStripProgressBar_NND.Style = ProgressBarStyle.Continuous
            ToolStripProgressBar_NND.Value = _value
        Else
            ToolStripProgressBar_NND.Style = ProgressBarStyle.Marquee
        End If
        ' The status text is refreshed only when the clock second changes. The rate is an average:
        ' 30000 bytes after 12 s gives 2500 b/s.
        If _NowSec <> Now.Second Then
            _NowSec = Now.Second
            Dim u As TimeSpan = Now() - _TimeStart
            _Speed = _value / u.TotalSeconds
            Dim str As String = _value.ToString & " bytes " & " " & _Speed.ToString & " b/s "
            THREAD_ToolStripStatusLabel_NND_Text(str)
        End If
    End Sub
    Private Sub nndBoot_Finish(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        If _can <> mCAN Then Exit Sub
        If _nnd <> mNND Then Exit Sub

        ToolStripProgressBar_NND.Visible = False
        THREAD_ToolStripStatusLabel_NND_Text(_mess)
        btnBootEvent.Enabled = True
        btnGoBootAPP.Enabled = True
    End Sub
    Private Sub nndBoot_Message(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        If _can <> mCAN Then Exit Sub
        If _nnd <> mNND Then Exit Sub

        THREAD_ToolStripStatusLabel_NND_Text(_mess)

        ' InStr gives a position, and any nonzero one counts as True. The last two characters are
        ' read as a hex node number, so a message ending in "1A" gives node 26. A new form opens
        ' unless that node is in the same find_CRIS group as this one or already has a form open.
        If InStr(_mess, BOOT_MESSAGE_NND_NEW) Then
            Dim nndNew As Byte
            nndNew = CByte("&H" & Strings.Right(_mess, 2))
            If find_CRIS(nndNew) = find_CRIS(mNND) Then Exit Sub
            If arrNNDopen(_can, nndNew) Then Exit Sub
            Dim frm As New frmNND(_can, nndNew, find_CRIS(nndNew), 0)
            frm.Show()
        End If
    End Sub
    Private Sub TabPage_BOOT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage_BOOT.Leave, TabPage_Common.Leave, TabPage_Remote.Leave, TabPage_OBJ.Leave
        ToolStripStatusLabel_NND.Text = ""
        ToolStripStatusLabel_NND.Visible = True
        ToolStripProgressBar_NND.Visible = False
    End Sub
    Private Sub THREAD_ToolStripStatusLabel_NND_Text(ByVal _str As String)
        ' Worker threads call this; Invoke runs the same method on the UI thread and blocks until
        ' it returns.
        If InvokeRequired Then
            Dim smt As New DELEGATE_ToolStripStatusLabel_NND_Text(AddressOf THREAD_ToolStripStatusLabel_NND_Text)
            Invoke(smt, New Object() {_str})
            Exit Sub
        End If
        ToolStripStatusLabel_NND.Text = _str
        ToolStripStatusLabel_NND.Visible = True
    End Sub
    '*****************************************************************************
    Private Const TIME_OBJ_ANSWER As Integer = 150

    Private Sub Button_OBJ_Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OBJ_Save.Click
        Dim pathName As String = ""
        ' The file path comes from the database entry whose NND_Number matches mNND; without one,
        ' the save stops.
        For Each x In xdocDB.Element("Table").Element("NND").Elements("Element")
            If x.Elements("NND_Number").Value = mNND Then pathName = x.Elements("NND_PathOBJ").Value : Exit For
        Next
        If pathName = "" Then
            PrintMessage("Error path OBJ file ... ", "Red", True)
            Exit Sub
        End If
        Dim File_OW As Integer = FreeFile()
        Dim txt As New StringBuilder("")
        Dim OK As Boolean = True
        Me.Enabled = False
        ' Selecting each item and then waiting TIME_OBJ_ANSWER ms comes before ControlOBJ's flags
        ' are read; a missing status or value ends the loop and marks failure.
        For i As Integer = 0 To CheckListOBJ.Items.Count - 1
            CheckListOBJ.SelectedIndex = i
            Wait(TIME_OBJ_ANSWER)
            If ControlOBJ.isStatus Then
                ' Line layout: object index, status, 1, kind (0 status, 1 cross, 2 value),
                ' sub-index, then intHEX of the value. Button_OBJ_Load reads the first two
                ' characters back as the index.
                txt.Append(byteHEX(i) & byteHEX(ControlOBJ.Status) & byteHEX(1) & byteHEX(0) & "00" & intHEX(ControlOBJ.Status) & vbCrLf)
            Else
                OK = False : Exit For
            End If
            ' OBJmodel And &H2 is 0 or 2, so this runs once (j = 0) or three times (j = 0..2); its
            ' Exit For leaves only this inner loop, and the value check still runs.
            For j As Integer = 0 To (arrCAN(mCAN).arrNND(mNND).OBJmodel And &H2)
                If ControlOBJ.isCross Then
                    txt.Append(byteHEX(i) & byteHEX(ControlOBJ.Status) & byteHEX(1) & byteHEX(1) & byteHEX(j) & intHEX(ControlOBJ.Cross(j)) & vbCrLf)
                Else
                    OK = False : Exit For
                End If
            Next
            If ControlOBJ.isValue Then
                txt.Append(byteHEX(i) & byteHEX(ControlOBJ.Status) & byteHEX(1) & byteHEX(2) & "00" & intHEX(ControlOBJ.Value) & vbCrLf)
            Else
                OK = False : Exit For
            End If
        Next
        ' The file is rewritten only when every item answered and the user confirms.
        If OK Then
            If MessageBox.Show("File replace?", "Warning!!!", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Try : Kill(pathName) : Catch ex As Exception : End Try
                FileOpen(File_OW, pathName, OpenMode.Output)
                Print(File_OW, txt.ToString())
                FileClose(File_OW)

            End If
        Else
            PrintMessage("Try again ...", "Red", True)
        End If
        Me.Enabled = True
    End Sub
    Private Sub Wait(ByVal _ms As Integer)
        ' Blocks the calling thread, here the UI thread, until OnTimer sets objTO and pulses. The
        ' While loop re-checks the flag, so a wake-up before the flag is set keeps waiting.
        objTO = False
        Dim timerCB As TimerCallback = New TimerCallback(AddressOf OnTimer)
        ' Due time and period are both _ms, so the timer keeps firing until it is disposed below.
        objTimer = New System.Threading.Timer(timerCB, Nothing, _ms, _ms)
        Monitor.Enter(Me)
        While (objTO = False)
            Monitor.Wait(Me)
        End While
        Monitor.Exit(Me)
        objTimer.Dispose()
        objTimer = Nothing
    End Sub
    Private Sub OnTimer(ByVal State As Object)
        ' The flag is set before the pulse, so a caller that has not yet reached Monitor.Wait sees
        ' it in its While test and does not block.
        objTO = True
        Monitor.Enter(Me)
        Monitor.PulseAll(Me)
        Monitor.Exit(Me)
    End Sub
    Private Sub Button_OBJ_Load_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OBJ_Load.Click
        Dim File_OW As Integer
        Dim data As String
        Dim pathName As String = ""
        For Each x In xdocDB.Element("Table").Element("NND").Elements("Element")
            If x.Elements("NND_Number").Value = mNND Then pathName = x.Elements("NND_PathOBJ").Value : Exit For
        Next
        ' Dir returns an empty string for a missing file, which also stops the load.
        If pathName = "" Or Len(Dir(pathName)) = 0 Then
            PrintMessage("Error path OBJs file ... ", "Red", True)
            Exit Sub
        End If
        If MessageBox.Show("Load new data to EEPROM?", "Warning!!!", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Me.Enabled = False
            CheckListOBJ.isUpdate = False
            ControlOBJ.Initialize(1, 0, 0)
            File_OW = FreeFile()
            FileOpen(File_OW, pathName, OpenMode.Input)
            ' Any read or parse error ends the load and is reported. The file is still closed and list
            ' updating is turned back on.
            Try
                While Not EOF(File_OW)
                    data = LineInput(File_OW)
                    ' The first two characters of each line are the hex object index written by
                    ' Save. The line is sent with the channel and node bytes in front, then 50 ms
                    ' pass before the next one.
                    CheckListOBJ.SelectedIndex = CInt("&H" & Mid(data, 1, 2))
                    OBJ_SendMess_CANdefault(byteHEX(mCAN) & byteHEX(mNND) & data)
                    Wait(50)
                End While
            Catch ex As Exception
                PrintMessage("Error loading OBJs file ... " & ex.Message, "Red", True)
            End Try
            FileClose(File_OW)
            ' This runs after a completed or failed read alike, so the list always ends back on
            ' item 0 with updating on.
            CheckListOBJ.isUpdate = True
            CheckListOBJ.SelectedIndex = 0
            Me.Enabled = True
        End If
    End Sub
    Private Sub Button_OBJ_PathFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OBJ_PathFile.Click
        ' The chosen path is written into this node's database entry, and the database is saved at
        ' once.
        SaveFileDialog1.InitialDirectory = g_PathDeviceDataBase
        SaveFileDialog1.Filter = "OBJs files (*.objs)|*.objs"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each x In xdocDB.Element("Table").Element("NND").Elements("Element")
                If x.Elements("NND_Number").Value = mNND Then
                    x.Elements("NND_PathOBJ").Value = SaveFileDialog1.FileName
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
        End If
        ' The tooltip shows the dialog's file name, which after a cancel is whatever name it last
        ' held.
        Me.ToolTip1.SetToolTip(Me.Button_OBJ_PathFile, SaveFileDialog1.FileName)
    End Sub
    Private Sub Button_OBJ_Name_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OBJ_Name.Click
        Me.Enabled = False
        CheckListOBJ.isUpdate = False
        ControlOBJ.Initialize(1, 0, 0)
        For i As Integer = 0 To CheckListOBJ.Items.Count - 1
            CheckListOBJ.SelectedIndex = i
            Dim str As String = "        "
            For Each x In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                ' The mark is padded with spaces and cut to exactly 8 characters; objects with no
                ' database entry send eight spaces.
                If x.Elements("OBJ_NND").Value = CStr(idNND) And x.Elements("OBJ_Number").Value = CStr(i) Then
                    str = Mid(x.Elements("OBJ_Mark").Value & "        ", 1, 8) : Exit For
                End If
            Next
            ' The name goes out in four calls with j = 1, 3, 5, 7, each followed by a 50 ms pause.
            For j As Integer = 1 To 8 Step 2
                OBJ_SendMess_CANsetName(byteHEX(mCAN) & byteHEX(mNND) & byteHEX(i), str, j)
                Wait(50)
            Next
        Next
        CheckListOBJ.isUpdate = True
        CheckListOBJ.SelectedIndex = 0
        Me.Enabled = True
    End Sub

    Friend ReadOnly Property ProgressBar() As ToolStripProgressBar
        Get
            Return ToolStripProgressBar_NND
        End Get
    End Property
    Friend ReadOnly Property CurrentTab() As TabPage
        Get
            ' Indexing by SelectedIndex throws when no tab is selected (index -1).
            Return TabControl_NND.TabPages.Item(TabControl_NND.SelectedIndex)
        End Get
    End Property
    Friend ReadOnly Property CAN() As Byte
        Get
            Return mCAN
        End Get
    End Property
    Friend ReadOnly Property NND() As Byte
        Get
            Return mNND
        End Get
    End Property
    '*******************************************************************************
    '-- Handles
    Private Sub ChB_Transparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChB_Transparent.CheckedChanged
        ' Switches between the application opacity setting and fully opaque.
        Opacity = If(ChB_Transparent.Checked, appOpacity, 1)
    End Sub
    Private Sub ChB_OnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChB_OnTop.CheckedChanged
        ChB_OnTop.Text = If(ChB_OnTop.Checked, "¤", "/")
        TopMost = sender.Checked
    End Sub
    Private Sub ChB_AC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChB_AutoClose.CheckedChanged
    End Sub

    Private Sub frmNND_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The QR tab is removed on every activation and added back only for node 255, which also
        ' loses the OBJ tab and has the node group disabled.
        evCAN.CauseEvent_evNewNND(mCAN, mNND, sender)
        TabControl_NND.TabPages.Remove(TabPageQRScan)
        If mNND = 255 Then
            TabControl_NND.TabPages.Add(TabPageQRScan)
            TabControl_NND.TabPages.Remove(TabPage_OBJ)
            GroupBox_NND.Enabled = False
        End If

    End Sub

    Private Sub StatusStrip_NND_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusStrip_NND.DoubleClick
        ToolStripStatusLabel_NND.Text = ""
    End Sub
    Private Function CheckChar(ByVal key As System.Windows.Forms.KeyPressEventArgs) As Boolean
        ' Only ASCII letters, digits and Backspace pass; the four masked boot fields below mark
        ' every other key as handled, so it is dropped.
        If ((key.KeyChar >= "a" And key.KeyChar <= "z") Or (key.KeyChar >= "A" And key.KeyChar <= "Z") Or (key.KeyChar >= "0" And key.KeyChar <= "9") Or key.KeyChar = Convert.ToChar(Keys.Back)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub mtbBootType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mtbBootType.KeyPress
        If Not CheckChar(e) Then
            e.Handled = True
        End If
    End Sub

    Private Sub mtbBootCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mtbBootCode.KeyPress
        If Not CheckChar(e) Then
            e.Handled = True
        End If
    End Sub

    Private Sub mtbBootRevHW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mtbBootRevHW.KeyPress
        If Not CheckChar(e) Then
            e.Handled = True
        End If
    End Sub

    Private Sub mtbBootMN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mtbBootMN.KeyPress
        If Not CheckChar(e) Then
            e.Handled = True
        End If
    End Sub

    Private Sub changesomething()
        ' Sends a fixed sequence on CAN channel 2: a first frame to one id, six 8-byte frames to a
        ' second id, a 4-byte frame to that id, then a 1-byte frame to the first id.
        Dim data(8 - 1) As Byte
        Dim lenght As Integer = 8
        Dim strdata As String
        Dim sNMT As String = ComboBox_NND.SelectedItem
        ' Asc reads only the first character and throws on empty text; Hex gives its code, so "A"
        ' becomes "41". The revision field needs at least two characters.
        Dim sHardType As String = Hex(Asc(mtbBootType.Text))
        Dim sHardCode As String = Hex(Asc(mtbBootCode.Text))
        Dim sHardRevHW As String = Hex(Asc(mtbBootRevHW.Text(0))) & Hex(Asc(mtbBootRevHW.Text(1)))

        strdata = "82 0F 00 00 00 00 00 20"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 6291392, 128, lenght, data)
        ' The frame string must come to 16 hex digits once spaces are removed, so the NMT
        ' selection must be two hex digits.
        strdata = "00 00 " & sNMT & " 04 FF FF " & sHardType & " " & sHardCode
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)
        strdata = "00 06 " & sHardRevHW & " 9A 91 5D 7D"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)
        strdata = "00 0C 03 3E 00 00 FF FF"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)
        strdata = "00 12 FF FF FF FF FF FF"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)
        strdata = "00 18 FF FF FF FF FF FF"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)

        ' With a length of 4 only the last four fields ("00 1E FF FF") are parsed; the underscore
        ' fields are never read.
        lenght = 4
        strdata = "__ __ __ __ 00 1E FF FF"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 8388544, 128, lenght, data)

        lenght = 1
        strdata = "__ __ __ __ __ __ __ 00"
        getDataArr(data, strdata, lenght)
        hwCAN.SendCanMsg(2, 6291392, 128, lenght, data)

    End Sub
    ''' <summary>
    ''' Spaces are removed, and the last dlc two-character groups are parsed into Data(0) onward:
    ''' dlc 1 on "__ __ __ __ __ __ __ 00" reads characters 15-16, "00". Bytes past dlc keep their
    ''' earlier values, and a non-hex group throws.
    ''' </summary>
    Private Sub getDataArr(ByRef Data() As Byte, ByVal strdata As String, dlc As Integer)
        Dim ind As Integer = 0
        For pos As Object = 8 - dlc To 7 Step 1
            Data(ind) = Convert.ToByte(Mid(strdata.Replace(" ", ""), 2 * pos + 1, 2), 16)
            ind += 1
        Next

    End Sub
End Class
