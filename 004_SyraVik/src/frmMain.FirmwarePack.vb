' Draws a scrolling traffic chart on the form, handles toolbar buttons and builds firmware pack
' files. OnPaintBackground fills the chart and text areas; OnPaint then draws a grid and one
' column per sample from the shared bbvArrTx/bbvArrRx ring buffers. CreateFirmwarePack reads a
' line-based script and collects three parts: a text summary in str_M, 16-byte records in bndata
' and concatenated HEX images in bin. It then joins them into one 16-byte-aligned binary with a
' CRC/offset/length header and writes it to a BIN folder. arrBOOTcmd builds the boot records the
' script's "©" lines add.
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "TBX color"
#End Region

    ''' <summary>
    ''' Draws over the background filled by OnPaintBackground: first the grid, then one vertical
    ''' column per stored sample.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim i As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim SY As Integer
        Dim WX As Integer
#Region "BBV"
        ' background map
        SY = bbvDY
        ' The chart is three times width_area wide, which is also the ring buffer length used
        ' below.
        WX = width_area * 3
        ' "/" is floating division, so the Integer result is rounded, not truncated; the loop
        ' draws max+1 horizontal lines upward from bbvDY.
        Dim max As Integer = WX / bbvGridH
        For i = 0 To max
            e.Graphics.DrawLine(bbvGridPen, 0, SY, WX, SY)
            SY = SY - bbvGridH
        Next
        ' Vertical lines start at bbvMover, so changing that value elsewhere shifts the grid
        ' sideways.
        X = bbvMover
        max = WX / bbvGridW
        For i = 1 To max
            e.Graphics.DrawLine(bbvGridPen, X, bbvY, X, bbvDY)
            X = X + bbvGridW
        Next
        ' bar
        X = 0
        ' Walks the ring buffer backwards from the slot before bbvID, so the newest sample lands
        ' at X = 0 and older ones move right.
        i = bbvID - 1
        WX = width_area * 3 - 1
        Do While X <= WX
            ' Wraps to the last buffer slot; this assumes the arrays hold width_area * 3 entries.
            If (i < 0) Then i = width_area * 3 - 1
            ' Tx height is measured up from the baseline bbvDY, since screen Y grows downward.
            Y = bbvDY - bbvArrTx(i)
            If bbvArrTx(i) <> 0 Then
                e.Graphics.DrawLine(bbvTxPen, X, bbvDY, X, Y)
                ' The Rx segment is stacked on top of the Tx bar; a zero Tx sample draws Rx
                ' straight from the baseline instead.
                e.Graphics.DrawLine(bbvRxPen, X, Y + 1, X, Y - bbvArrRx(i))
            Else
                e.Graphics.DrawLine(bbvRxPen, X, Y, X, Y - bbvArrRx(i))
            End If
            X = X + 1
            i = i - 1
        Loop
#End Region
    End Sub
    ''' <summary>
    ''' Paints the chart and text-box rectangles so OnPaint's lines land on a known fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.FillRectangle(bbvBrush, bbvRange)
        e.Graphics.FillRectangle(tbxBrush, tbxRange)
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs)
        Const ll = ""
        Const cc As String = "Black"
        PrintMessage(ll, cc, False)
    End Sub

    Private Sub tsbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpen.Click

    End Sub

    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click

    End Sub

    Private Sub tsbPref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPref.Click
        Dim Formula As New frmProperties
        Formula.Show()
    End Sub


    Private Sub tsbChip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbChip.Click
        ' Reuses the menu handler so the button and the menu item act the same way.
        MenuItem_DemoAddNND_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Toggles the features, relocation and auto-load flags together and keeps the menu checks,
    ''' menu text and button icon in step with them.
    ''' </summary>
    Private Sub tsbApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbApp.Click
        If (ENABLE_FEATURES = True) Then
            ENABLE_FEATURES = False
            ENABLE_RELOCATION = False
            ENABLE_AUTOLOAD_APP = False
            TSMI_AutoLoadAPP.Checked = False
            TSMI_EnableRelocation.Checked = False
            mnuObjectEnableFeatures.Text = "Enable features"
            tsbApp.Image = My.Resources.cross
        Else
            ENABLE_FEATURES = True
            ENABLE_RELOCATION = True
            ENABLE_AUTOLOAD_APP = True
            TSMI_AutoLoadAPP.Checked = True
            TSMI_EnableRelocation.Checked = True
            tsbApp.Image = My.Resources.verify
            mnuObjectEnableFeatures.Text = "Disable features"
        End If

    End Sub

    Private Sub tsbAnalizer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAnalizer.Click
        Dim Formula As New frmAnalizer
        Formula.Show()
    End Sub


#Region "IOBJ and FirmWarePack"

    ''' <summary>
    ''' Appends a text block to the chosen .iobj file: a blank line, a "#NN" node header, then one
    ''' tab-separated line per object.
    ''' </summary>
    Private Sub menuitemVOBJ_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuitemVOBJ_Info.Click
        SaveFileDialog1.Filter = "OBJ info files (*.iobj)|*.iobj"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Title = "Add to file ..."
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Runs only when exactly one node is selected and the object list has entries.
            If CheckedListBox_NND.SelectedItems.Count = 1 AndAlso CheckListOBJ.Items.Count > 0 Then
                ' Count+2 slots: two header lines plus one line per object.
                Dim str_info(CheckListOBJ.Items.Count + 1) As String
                str_info(0) = vbCrLf
                str_info(1) = "#" & g_XAF.NND.ToString("X2") & vbCrLf
                For i As Integer = 0 To CheckListOBJ.Items.Count - 1
                    ' The key is node hex plus index hex, e.g. node &H1A, object 3 gives "1A03";
                    ' Mid(...,5) drops the first four characters of the list text.
                    str_info(2 + i) = g_XAF.NND.ToString("X2") & i.ToString("X2") & vbTab & Mid(CheckListOBJ.Items(i), 5) & vbTab & "|||||||" & vbCrLf
                Next
                ' Each piece is appended (append = True), so existing file content is kept.
                For Each str_temp In str_info
                    My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, str_temp, True)
                Next
            End If
        End If
    End Sub

    Private Sub miFirmwarePack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFirmwarePack.Click
        CreateFirmwarePack(250)
    End Sub

    ''' <summary>
    ''' Builds the pack in memory from the script and writes it only after every check has passed.
    ''' </summary>
    Private Sub CreateFirmwarePack(Optional ByVal nnd_srv As Byte = &HFE)
        Dim nnd_dev As Byte
        Dim pack_bin() As Byte
        Dim fw_dir As String = Nothing
        Dim file_path As String = Nothing
        Dim searchedNode As XElement
        Dim idx As Integer = 1

        Try
            ' Reads the last-used firmware folder from the settings XML; a missing element is
            ' ignored.
            For Each searchedNode In xdoc.Element("Table").Elements("Element")
                If searchedNode.Element("Name").Value = "Path_FW" Then
                    fw_dir = searchedNode.Element("Value").Value
                End If
            Next
        Catch ex As Exception
        End Try
        If fw_dir <> Nothing Then
            Try
                OpenFileDialog1.InitialDirectory = fw_dir
            Catch ex As Exception
            End Try
        End If
        OpenFileDialog1.Filter = "Script files (*.txt)|*.txt"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If Len(OpenFileDialog1.FileName.Length) Then
                file_path = OpenFileDialog1.FileName
                ' Leaves idx one past the last backslash, e.g. "C:\fw\HEX\a.txt" gives idx 11.
                While InStr(idx, file_path, "\") <> 0
                    idx = InStr(idx, file_path, "\") + 1
                End While
                ' Keeps the folder with its trailing backslash ("C:\fw\HEX\") and saves it as
                ' Path_FW for the next dialog.
                fw_dir = Mid(file_path, 1, idx - 1)
                If fw_dir.Length Then
                    For Each searchedNode In xdoc.Element("Table").Elements("Element")
                        If searchedNode.Element("Name").Value = "Path_FW" Then
                            searchedNode.Element("Value").Value = fw_dir
                        End If
                    Next
                    xdoc.Save(xdocfilename)
                End If
                Dim intfile = FreeFile()
                Try
                    FileOpen(intfile, file_path, OpenMode.Input)
                Catch ex As Exception
                    Exit Sub
                End Try

                Dim str_temp As String
                Dim _str_APPname = " "
                Dim str_M As String = "crc_PACK_off_len"
                Dim bndata() As Byte = Nothing
                Dim bin() As Byte = Nothing
                Dim dev As BOOT_DEV_STRUCT
                Dim str_dev As String
                Dim rec_count As Integer = 0
                Dim line_num = 0
                Dim offset As Integer = 0
                Dim ostrerr = ""
                Dim str_APPver = ""
                Dim str_APPname = ""
                Dim str_APPcode = "FF"
                Dim _len As Integer
                Dim _crc32 As UInt32
                Dim first_chr As Char
                Dim ver_byte As Byte

                ' Each line is dispatched on its first character. A "[" line opens a section, and
                ' later lines depend on the section name kept in _str_APPname and the node in
                ' nnd_dev.
                While EOF(intfile) = False
                    str_temp = LineInput(intfile)
                    line_num += 1
                    If Len(str_temp) Then
                        first_chr = CChar(Mid(str_temp, 1, 1))
                        Select Case first_chr
                            Case ";"C 'comment
                            ' Every section header also adds a 16-byte record, and it resets the
                            ' node and image size so data from one section cannot spill into the
                            ' next.
                            Case "["C 'idx
                                nnd_dev = 255
                                dev.size = 0
                                _str_APPname = str_temp
                                Dim rec_pos = rec_count * 16
                                rec_count += 1
                                ReDim Preserve bndata(rec_count * 16 - 1)
                                ' Copies the first 15 header characters, zero-padded, and the 16th
                                ' byte is always 0.
                                For i = 1 To 15
                                    If (i < (str_temp.Length + 1)) Then
                                        bndata(rec_pos) = AscW(Mid(str_temp, i, 1))
                                    Else
                                        bndata(rec_pos) = 0
                                    End If
                                    rec_pos += 1
                                Next
                                bndata(rec_pos) = 0
                                Select Case Mid(str_temp, 2, 1)
                                    Case "@" '[@test]
                                        Try
                                            str_APPcode = Mid(str_temp, 3, 2)
                                        Catch ex As Exception
                                            ostrerr = "Error APP code in line: " & line_num
                                            GoTo breakproc
                                        End Try
                                    Case "#", "$", "%" 'dev
                                        Try
                                            ' "&H" plus two hex digits converts to the node byte,
                                            ' e.g. "[#1A]" gives 26; text that is not hex throws
                                            ' and is reported as a bad NND.
                                            nnd_dev = "&H" & Mid(str_temp, 3, 2)
                                        Catch ex As Exception
                                            ostrerr = "Error NND in line: " & line_num
                                            GoTo breakproc
                                        End Try
                                    ' "[END]" adds one extra record of all &HFF bytes after its
                                    ' own header record, which ends the record table.
                                    Case "E"
                                        If (_str_APPname = "[END]") Then
                                            str_M = str_M & vbCrLf & _str_APPname & vbCrLf
                                            rec_pos = rec_count * 16
                                            rec_count += 1
                                            ReDim Preserve bndata(rec_count * 16 - 1)
                                            Dim ff_rec(15) As Byte
                                            For i = 0 To 15
                                                ff_rec(i) = 255
                                            Next
                                            System.Array.Copy(ff_rec, 0, bndata, rec_pos, 16)
                                        End If
                                    Case "A"
                                        If (_str_APPname = "[APP]") Then
                                            str_M = str_M & _str_APPname
                                        End If
                                    Case "C"
                                        If (_str_APPname = "[CMD]") Then
                                            str_M = str_M & vbCrLf & _str_APPname
                                        End If
                                End Select
                            ' A space-prefixed line is data for the current section; under [APP]
                            ' and [VER] it must be exactly five characters, a space plus four.
                            Case " "C '_
                                If _str_APPname = "[APP]" Then
                                    If str_temp.Length <> 5 Then
                                        ostrerr = "Error APP name format in line: " & line_num
                                        GoTo breakproc
                                    Else
                                        str_APPname = Mid(str_temp, 2, 4)
                                        str_M = str_M & str_temp
                                    End If
                                ElseIf _str_APPname = "[VER]" Then
                                    If str_temp.Length <> 5 Then
                                        ostrerr = "Error VER format in line: " & line_num
                                        GoTo breakproc
                                    Else
                                        str_APPver = Mid(str_temp, 2, 4)
                                        str_M = str_M & " pack build " & str_APPver
                                    End If
                                Else
                                    str_M = str_M & str_temp
                                End If
                            ' "%path%" replaces the folder for later file lines; the text between
                            ' the first two "%" signs is used.
                            Case "%"C 'path
                                Dim path_parts = Split(str_temp, "%")
                                If path_parts(1).Length Then
                                    fw_dir = ""
                                    fw_dir = path_parts(1)
                                End If
                            Case """"C
                                ' A "%" line stores its path without a trailing backslash, so one
                                ' is added here.
                                If (Mid(fw_dir, fw_dir.Length, 1) <> "\") Then fw_dir = fw_dir & "\"
                                If nnd_dev = 255 Then
                                    ostrerr = "Unknown NND in line: " & line_num
                                    GoTo breakproc
                                End If
                                Dim name_parts = Split(str_temp, """")
                                file_path = fw_dir & name_parts(1)
                                ReDim dev.idMCU(0)
                                Select Case Mid(_str_APPname, 2, 1)
                                    Case "$"
                                        str_dev = "BOOT"
                                    Case "#"
                                        str_dev = "APP"
                                    Case "%"
                                        str_dev = "DATA"
                                    Case Else
                                        ostrerr = "Unknown DEV for line: " & line_num
                                        GoTo breakproc
                                End Select
                                dev.pathHex = file_path
                                ' arrFWfile loads the HEX file and fills dev (size, name, version,
                                ' MCU id); the section's second character picks BOOT, APP or DATA.
                                Dim img_bin() As Byte = arrFWfile(nnd_dev, str_dev, dev)
                                If img_bin.Length < 10 Then
                                    ostrerr = "Error HEX in line: " & line_num
                                    GoTo breakproc
                                End If
                                ' The header is padded or cut to five characters so the summary
                                ' lines align.
                                str_M = str_M & vbCrLf & Mid(_str_APPname & "     ", 1, 5) & " «" & dev.NameMe & "» ver. " & dev.Version & " (" & dev.idMCU(0) & ")"
                                ' The image is copied at the current offset, but offset only
                                ' advances on a "©" line; without one, the next image overwrites
                                ' this one.
                                ReDim Preserve bin(offset + dev.size - 1)
                                System.Array.Copy(img_bin, 0, bin, offset, dev.size)
                            ' Command lines: every "pp" is replaced by the APP code from "[@xx]"
                            ' (default "FF"), then arrCANcmd turns the line into one 16-byte
                            ' record.
                            Case "!"C, "+"C, "-"C, "<"C, ">"C, "?"C, "^"C, "~"C
                                If str_APPcode = "" Then
                                    ostrerr = "Undefine APP code (no [@xx] test APP) for line: " & line_num
                                    GoTo breakproc
                                End If
                                str_temp = str_temp.Replace("pp", str_APPcode)
                                ' The record slot is reserved before the conversion; on failure
                                ' the loop exits, so the slot is never used.
                                Dim rec_pos = rec_count * 16
                                rec_count += 1
                                ReDim Preserve bndata(rec_count * 16 - 1)
                                Dim cmd_rec() As Byte = arrCANcmd(nnd_dev, str_temp, dev)
                                If cmd_rec Is Nothing Then
                                    ostrerr = "Unknown data in line: " & line_num
                                    GoTo breakproc
                                Else
                                    System.Array.Copy(cmd_rec, 0, bndata, rec_pos, 16)
                                End If
                            ' Commits the last loaded image: it needs a known node and a loaded
                            ' HEX.
                            Case "©"C
                                If nnd_dev = 255 Then
                                    ostrerr = "Unknown NND in line: " & line_num
                                    GoTo breakproc
                                End If
                                If dev.size = 0 Then
                                    ostrerr = "Unknown HEX in line: " & line_num
                                    GoTo breakproc
                                End If
                                Dim rec_pos = rec_count * 16
                                rec_count += 1
                                ReDim Preserve bndata(rec_count * 16 - 1)
                                Dim cmd_rec() As Byte = arrBOOTcmd(nnd_dev, str_temp, dev)
                                ' Bytes 4-7 receive the image's little-endian offset inside the
                                ' binary area; arrBOOTcmd leaves them zero.
                                cmd_rec(4) = (offset >> 0) And &HFF
                                cmd_rec(5) = (offset >> 8) And &HFF
                                cmd_rec(6) = (offset >> 16) And &HFF
                                cmd_rec(7) = (offset >> 24) And &HFF
                                System.Array.Copy(cmd_rec, 0, bndata, rec_pos, 16)
                                offset += dev.size
                                str_M = str_M & " " & dev.size
                            Case Else
                                ostrerr = "Unknown command in line: " & line_num
                                GoTo breakproc
                        End Select
                    End If
                End While
' Both normal end of file and every error jump arrive here, so the file is always closed.
breakproc:
                FileClose(intfile)
                ' Later checks overwrite earlier messages, so only the last failing check is
                ' reported.
                If ostrerr = "" Then
                    If rec_count = 0 Then
                        ostrerr = "Unknown file"
                    End If
                    If str_APPname = "" Then
                        ostrerr = "Unknown APP name"
                    End If
                    If str_APPver = "" Then
                        ostrerr = "Unknown VER"
                    End If
                    If _str_APPname <> "[END]" Then
                        ostrerr = "No END section"
                    End If
                End If
                If ostrerr <> "" Then
                    MsgBox(ostrerr)
                    Return
                End If
                ' str_M starts with the 16-character "crc_PACK_off_len" placeholder, which becomes
                ' header bytes 0-15; bytes 4-7 stay as the ASCII text "PACK".
                str_M = str_M & vbCrLf
                ReDim Preserve pack_bin(str_M.Length - 1)
                pack_bin(0) = &H20
                For i = 1 To str_M.Length
                    pack_bin(i - 1) = AscW(Mid(str_M, i, 1))
                Next
                ' Rounds the text block up to a multiple of 16 with at least two zero bytes after
                ' the text, e.g. 100 characters give _len 101 and a size of (117 And &HFFFF0) =
                ' 112.
                _len = pack_bin.Length + 1
                ReDim Preserve pack_bin(((_len + &H10) And &HFFFF0) - 1)
                pack_bin(_len) = 0
                _len = pack_bin.Length
                ' The record table starts right after the aligned text, so its offset is a
                ' multiple of 16.
                If Not bndata Is Nothing Then
                    ReDim Preserve pack_bin(_len + bndata.Length - 1)
                    Array.Copy(bndata, 0, pack_bin, _len, bndata.Length)
                End If
                ' _len now holds the start of the image area, which is later written to bytes
                ' 8-11.
                _len = pack_bin.Length
                If Not bndata Is Nothing Then
                    ' Trims bin to the total committed by "©" lines, dropping any trailing image
                    ' that was never committed.
                    ReDim Preserve bin(offset - 1)
                    ReDim Preserve pack_bin(_len + bin.Length - 1)
                    Array.Copy(bin, 0, pack_bin, _len, bin.Length)
                End If
                'size
                ReDim Preserve pack_bin(((pack_bin.Length + &H10) And &HFFFF0) - 1)
                ' Header bytes 8-11 hold the image-area offset, little-endian.
                pack_bin(8) = (_len >> 0) And &HFF
                pack_bin(9) = (_len >> 8) And &HFF
                pack_bin(10) = (_len >> 16) And &HFF
                pack_bin(11) = (_len >> 24) And &HFF
                ' Bytes 12-15 hold the total length minus the four CRC bytes.
                _len = pack_bin.Length - 4
                pack_bin(12) = (_len >> 0) And &HFF
                pack_bin(13) = (_len >> 8) And &HFF
                pack_bin(14) = (_len >> 16) And &HFF
                pack_bin(15) = (_len >> 24) And &HFF
                ' The CRC is computed after the offset and length fields are filled in and is
                ' stored little-endian in bytes 0-3.
                _crc32 = CalculateCRC32(pack_bin, 0, 4)
                pack_bin(0) = (_crc32 >> 0) And &HFF
                pack_bin(1) = (_crc32 >> 8) And &HFF
                pack_bin(2) = (_crc32 >> 16) And &HFF
                pack_bin(3) = (_crc32 >> 24) And &HFF
                ' The version byte takes the low nibbles of the first and third version
                ' characters, e.g. "2.3b" gives &H23; the fourth character is added as a separate
                ' byte.
                ver_byte = (AscW(Mid(str_APPver, 1, 1)) And &HF) << 4
                ver_byte = ver_byte + (AscW(Mid(str_APPver, 3, 1)) And &HF)
                ' The name joins "FF", the APP code, the version byte and the fourth version
                ' character's code, then ".BIN".
                Dim _res_fname_BIN As String = "FF" & str_APPcode & byteHEX(ver_byte)
                _res_fname_BIN = _res_fname_BIN & byteHEX(CByte(AscW(Mid(str_APPver, 4, 1)))) & ".BIN"
                ' A folder ending in "\HEX\" is swapped for its sibling "\BIN\", e.g. "C:\fw\HEX\"
                ' becomes "C:\fw\BIN\".
                If (fw_dir.Length > 4) Then
                    If (Strings.Right(fw_dir, 5) = "\HEX\") Then
                        fw_dir = Mid(fw_dir, 1, fw_dir.Length - 5) & "\BIN\"
                    End If
                End If
                ' An existing file is replaced only after the user confirms; answering No skips
                ' the write.
                If System.IO.Directory.Exists(fw_dir) = False Then
                    System.IO.Directory.CreateDirectory(fw_dir)
                Else
                    If System.IO.File.Exists(fw_dir & _res_fname_BIN) Then
                        If MsgBox("Replace file:" & vbCrLf & fw_dir & _res_fname_BIN, MsgBoxStyle.YesNo) = MsgBoxResult.No Then GoTo finish
                        System.IO.File.Delete(fw_dir & _res_fname_BIN)
                    End If
                End If
                System.IO.File.WriteAllBytes(fw_dir & _res_fname_BIN, pack_bin)
                ' Drops the 16-character header placeholder before showing the summary and the
                ' output path.
                str_M = Mid(str_M, 17, str_M.Length - 16) & vbCrLf & fw_dir & _res_fname_BIN
                MsgBox(str_M)
            End If
        End If
finish:
    End Sub

    ''' <summary>
    ''' Builds a 16-byte boot record: command character, node, MCU id, flash, four zero bytes filled
    ''' later by the caller, then the image size and dev.offset as little-endian 32-bit values.
    ''' </summary>
    Private Function arrBOOTcmd(ByVal _nnd_boot As Byte, ByVal _str As String, ByRef _dev As BOOT_DEV_STRUCT) As Byte()
        Return {AscW(Mid(_str, 1, 1)), _nnd_boot, _
                _dev.idMCU(0), _dev.flash, _
                0, &H0, 0, 0, _
                (_dev.size >> 0) And &HFF, (_dev.size >> 8) And &HFF, _
                (_dev.size >> 16) And &HFF, (_dev.size >> 24) And &HFF, _
                (_dev.offset >> 0) And &HFF, (_dev.offset >> 8) And &HFF, _
                (_dev.offset >> 16) And &HFF, (_dev.offset >> 24) And &HFF}
    End Function

#End Region

End Class
