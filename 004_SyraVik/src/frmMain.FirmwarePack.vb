Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "TBX color"
#End Region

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
        WX = width_area * 3
        ' "/" gives a Double that is rounded to Integer, not truncated.
        Dim max As Integer = WX / bbvGridH
        For i = 0 To max
            e.Graphics.DrawLine(bbvGridPen, 0, SY, WX, SY)
            SY = SY - bbvGridH
        Next
        ' bbvMover shifts the vertical grid lines so the grid scrolls with the data.
        X = bbvMover
        max = WX / bbvGridW
        For i = 1 To max
            e.Graphics.DrawLine(bbvGridPen, X, bbvY, X, bbvDY)
            X = X + bbvGridW
        Next
        ' bar
        X = 0
        ' The ring buffer is read backwards from the entry before bbvID, so the newest sample is
        ' drawn at the left edge.
        i = bbvID - 1
        WX = width_area * 3 - 1
        Do While X <= WX
            ' The index wraps to the last slot, so bbvArrTx and bbvArrRx need at least
            ' width_area*3 entries.
            If (i < 0) Then i = width_area * 3 - 1
            Y = bbvDY - bbvArrTx(i)
            If bbvArrTx(i) <> 0 Then
                e.Graphics.DrawLine(bbvTxPen, X, bbvDY, X, Y)
                ' With transmit traffic, the receive bar is stacked on top of the transmit bar.
                ' Otherwise it starts from the baseline.
                e.Graphics.DrawLine(bbvRxPen, X, Y + 1, X, bbvDY - bbvArrRx(i))
            Else
                e.Graphics.DrawLine(bbvRxPen, X, Y, X, Y - bbvArrRx(i))
            End If
            X = X + 1
            i = i - 1
        Loop
#End Region
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.FillRectangle(bbvBrush, bbvRange)
        e.Graphics.FillRectangle(tbxBrush, tbxRange)
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs)
        ' Clicking the status bar clears the message line.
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
        MenuItem_DemoAddNND_Click(sender, e)
    End Sub

    Private Sub tsbApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbApp.Click
        ' All three flags are switched together, so enabling features also turns on relocation and
        ' auto-loading.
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

    Private Sub menuitemVOBJ_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuitemVOBJ_Info.Click
        SaveFileDialog1.Filter = "OBJ info files (*.iobj)|*.iobj"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Title = "Add to file ..."
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The file is written only when exactly one NND is selected and there are objects,
            ' even after the dialog was confirmed.
            If CheckedListBox_NND.SelectedItems.Count = 1 AndAlso CheckListOBJ.Items.Count > 0 Then
                ' Upper bound Count+1 gives Count+2 entries: a blank line, the "#NND" line, then
                ' one line per object.
                Dim str_info(CheckListOBJ.Items.Count + 1) As String
                str_info(0) = vbCrLf
                str_info(1) = "#" & g_XAF.NND.ToString("X2") & vbCrLf
                For i As Integer = 0 To CheckListOBJ.Items.Count - 1
                    ' Each key is the NND and the item index, both as hex. The first four
                    ' characters of each item's text are dropped.
                    str_info(2 + i) = g_XAF.NND.ToString("X2") & i.ToString("X2") & vbTab & Mid(CheckListOBJ.Items(i), 5) & vbTab & "|||||||" & vbCrLf
                Next
                For Each str_temp In str_info
                    ' Each line is appended, so repeated exports add to the same file.
                    My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, str_temp, True)
                Next
            End If
        End If
    End Sub

    Private Sub miFirmwarePack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFirmwarePack.Click
        CreateFirmwarePack(250)
    End Sub

    Private Sub CreateFirmwarePack(Optional ByVal nnd_srv As Byte = &HFE)
        Dim nnd_dev As Byte
        Dim abin() As Byte
        Dim _nnd_str As String = Nothing
        Dim xmlpath As String = Nothing
        Dim searchedNode As XElement
        Dim idx As Integer = 1

        Try
            ' A missing or malformed configuration just leaves no start folder.
            For Each searchedNode In xdoc.Element("Table").Elements("Element")
                If searchedNode.Element("Name").Value = "Path_FW" Then
                    _nnd_str = searchedNode.Element("Value").Value
                End If
            Next
        Catch ex As Exception
        End Try
        If _nnd_str <> Nothing Then
            Try
                OpenFileDialog1.InitialDirectory = _nnd_str
            Catch ex As Exception
            End Try
        End If
        OpenFileDialog1.Filter = "Script files (*.txt)|*.txt"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If Len(OpenFileDialog1.FileName.Length) Then
                xmlpath = OpenFileDialog1.FileName
                ' idx ends one past the last backslash, so the folder keeps its trailing
                ' backslash. For example, "C:\fw\hex\a.txt" gives "C:\fw\hex\".
                While InStr(idx, xmlpath, "\") <> 0
                    idx = InStr(idx, xmlpath, "\") + 1
                End While
                _nnd_str = Mid(xmlpath, 1, idx - 1)
                If _nnd_str.Length Then
                    For Each searchedNode In xdoc.Element("Table").Elements("Element")
                        If searchedNode.Element("Name").Value = "Path_FW" Then
                            searchedNode.Element("Value").Value = _nnd_str
                        End If
                    Next
                    ' The folder of the chosen script is saved back to the configuration and
                    ' offered next time.
                    xdoc.Save(xdocfilename)
                End If
                Dim intfile = FreeFile()
                Try
                    FileOpen(intfile, xmlpath, OpenMode.Input)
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
                Dim ecn As Integer = 0
                Dim test_idx = 0
                Dim offset As Integer = 0
                Dim ostrerr = ""
                Dim str_APPver = ""
                Dim str_APPname = ""
                Dim str_testtest = "FF"
                Dim _len As Integer
                Dim _crc32 As UInt32
                Dim vchr As Char
                Dim ver_byte As Byte

                While EOF(intfile) = False
                    str_temp = LineInput(intfile)
                    test_idx += 1
                    If Len(str_temp) Then
                        vchr = CChar(Mid(str_temp, 1, 1))
                        Select Case vchr
                            Case ";"C 'comment
                            Case "["C 'idx
                                ' 255 means no device is set, and a quoted HEX line or © line is
                                ' rejected until a [#xx], [$xx] or [%xx] header sets one.
                                nnd_dev = 255
                                dev.size = 0
                                _str_APPname = str_temp
                                ' Each section header takes one 16-byte record: up to 15 header
                                ' characters, zero padded, with a zero 16th byte.
                                Dim org_ecn = ecn * 16
                                ecn += 1
                                ReDim Preserve bndata(ecn * 16 - 1)
                                For i = 1 To 15
                                    If (i < (str_temp.Length + 1)) Then
                                        ' Header characters are stored one byte each, so they must
                                        ' be single-byte characters.
                                        bndata(org_ecn) = AscW(Mid(str_temp, i, 1))
                                    Else
                                        bndata(org_ecn) = 0
                                    End If
                                    org_ecn += 1
                                Next
                                bndata(org_ecn) = 0
                                Select Case Mid(str_temp, 2, 1)
                                    Case "@" '[@test]
                                        Try
                                            str_testtest = Mid(str_temp, 3, 2)
                                        Catch ex As Exception
                                            ostrerr = "Error APP code in line: " & test_idx
                                            GoTo breakproc
                                        End Try
                                    Case "#", "$", "%" 'dev
                                        Try
                                            ' The two characters after the marker are read as hex,
                                            ' and a non-hex value throws and is reported.
                                            nnd_dev = "&H" & Mid(str_temp, 3, 2)
                                        Catch ex As Exception
                                            ostrerr = "Error NND in line: " & test_idx
                                            GoTo breakproc
                                        End Try
                                    Case "E"
                                        If (_str_APPname = "[END]") Then
                                            str_M = str_M & vbCrLf & _str_APPname & vbCrLf
                                            org_ecn = ecn * 16
                                            ecn += 1
                                            ReDim Preserve bndata(ecn * 16 - 1)
                                            ' [END] adds a further record of sixteen &HFF bytes
                                            ' after its own header record.
                                            Dim _zero(15) As Byte
                                            For i = 0 To 15
                                                _zero(i) = 255
                                            Next
                                            System.Array.Copy(_zero, 0, bndata, org_ecn, 16)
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
                            Case " "C '_
                                If _str_APPname = "[APP]" Then
                                    ' The line must be a space plus exactly four characters.
                                    If str_temp.Length <> 5 Then
                                        ostrerr = "Error APP name format in line: " & test_idx
                                        GoTo breakproc
                                    Else
                                        str_APPname = Mid(str_temp, 2, 4)
                                        str_M = str_M & str_temp
                                    End If
                                ElseIf _str_APPname = "[VER]" Then
                                    If str_temp.Length <> 5 Then
                                        ostrerr = "Error VER format in line: " & test_idx
                                        GoTo breakproc
                                    Else
                                        str_APPver = Mid(str_temp, 2, 4)
                                        str_M = str_M & " pack build " & str_APPver
                                    End If
                                Else
                                    str_M = str_M & str_temp
                                End If
                            Case "%"C 'path
                                ' The text between the first two % signs becomes the folder for
                                ' the following HEX lines.
                                Dim _spl4 = Split(str_temp, "%")
                                If _spl4(1).Length Then
                                    _nnd_str = ""
                                    _nnd_str = _spl4(1)
                                End If
                            Case """"C
                                ' A trailing backslash is added so the file name can be joined
                                ' directly.
                                If (Mid(_nnd_str, _nnd_str.Length, 1) <> "\") Then _nnd_str = _nnd_str & "\"
                                If nnd_dev = 255 Then
                                    ostrerr = "Unknown NND in line: " & test_idx
                                    GoTo breakproc
                                End If
                                Dim _spl2 = Split(str_temp, """")
                                xmlpath = _nnd_str & _spl2(1)
                                ReDim dev.idMCU(0)
                                ' The marker of the current section picks the image kind: $ boot,
                                ' # application, % data.
                                Select Case Mid(_str_APPname, 2, 1)
                                    Case "$"
                                        str_dev = "BOOT"
                                    Case "#"
                                        str_dev = "APP"
                                    Case "%"
                                        str_dev = "DATA"
                                    Case Else
                                        ostrerr = "Unknown DEV for line: " & test_idx
                                        GoTo breakproc
                                End Select
                                dev.pathHex = xmlpath
                                Dim bbin() As Byte = arrFWfile(nnd_dev, str_dev, dev)
                                ' An image shorter than 10 bytes counts as a failed load.
                                If bbin.Length < 10 Then
                                    ostrerr = "Error HEX in line: " & test_idx
                                    GoTo breakproc
                                End If
                                str_M = str_M & vbCrLf & Mid(_str_APPname & "     ", 1, 5) & " «" & dev.NameMe & "» ver. " & dev.Version & " (" & dev.idMCU(0) & ")"
                                ' The image is copied at the current offset, but offset only moves
                                ' on a © line, so a second quoted HEX line before a © line
                                ' overwrites the first image.
                                ReDim Preserve bin(offset + dev.size - 1)
                                System.Array.Copy(bbin, 0, bin, offset, dev.size)
                            Case "!"C, "+"C, "-"C, "<"C, ">"C, "?"C, "^"C, "~"C
                                If str_testtest = "" Then
                                    ostrerr = "Undefine APP code (no [@xx] test APP) for line: " & test_idx
                                    GoTo breakproc
                                End If
                                ' "pp" in a command line is replaced by the test code from [@xx],
                                ' "FF" when no such header came first.
                                str_temp = str_temp.Replace("pp", str_testtest)
                                Dim org_ecn = ecn * 16
                                ecn += 1
                                ReDim Preserve bndata(ecn * 16 - 1)
                                Dim _dLS() As Byte = arrCANcmd(nnd_dev, str_temp, dev)
                                If _dLS Is Nothing Then
                                    ostrerr = "Unknown data in line: " & test_idx
                                    GoTo breakproc
                                Else
                                    ' arrCANcmd must return at least 16 bytes, because exactly 16
                                    ' are copied.
                                    System.Array.Copy(_dLS, 0, bndata, org_ecn, 16)
                                End If
                            Case "©"C
                                If nnd_dev = 255 Then
                                    ostrerr = "Unknown NND in line: " & test_idx
                                    GoTo breakproc
                                End If
                                ' dev.size is reset by every header, so a © line needs a HEX line
                                ' after the last header.
                                If dev.size = 0 Then
                                    ostrerr = "Unknown HEX in line: " & test_idx
                                    GoTo breakproc
                                End If
                                Dim org_ecn = ecn * 16
                                ecn += 1
                                ReDim Preserve bndata(ecn * 16 - 1)
                                Dim _dLS() As Byte = arrBOOTcmd(nnd_dev, str_temp, dev)
                                ' Bytes 4-7 get this image's position inside the image area,
                                ' little endian, before offset is advanced past it.
                                _dLS(4) = (offset >> 0) And &HFF
                                _dLS(5) = (offset >> 8) And &HFF
                                _dLS(6) = (offset >> 16) And &HFF
                                _dLS(7) = (offset >> 24) And &HFF
                                System.Array.Copy(_dLS, 0, bndata, org_ecn, 16)
                                offset += dev.size
                                str_M = str_M & " " & dev.size
                            Case Else
                                ostrerr = "Unknown command in line: " & test_idx
                                GoTo breakproc
                        End Select
                    End If
                End While
breakproc:
                FileClose(intfile)
                ' Later checks overwrite earlier messages, so only the last failing one is shown,
                ' with a missing [END] taking priority.
                If ostrerr = "" Then
                    If ecn = 0 Then
                        ostrerr = "Unknown file"
                    End If
                    If str_APPname = "" Then
                        ostrerr = "Unknown APP name"
                    End If
                    If str_APPver = "" Then
                        ostrerr = "Unknown VER"
                    End If
                    ' _str_APPname holds the last header read, so the script must end in the [END]
                    ' section.
                    If _str_APPname <> "[END]" Then
                        ostrerr = "No END section"
                    End If
                End If
                If ostrerr <> "" Then
                    MsgBox(ostrerr)
                    Return
                End If
                str_M = str_M & vbCrLf
                ' The first 16 characters of str_M become the header. Bytes 0-3, 8-11 and 12-15
                ' are overwritten below, and bytes 4-7 keep the text "PACK".
                ReDim Preserve abin(str_M.Length - 1)
                abin(0) = &H20
                For i = 1 To str_M.Length
                    abin(i - 1) = AscW(Mid(str_M, i, 1))
                Next
                ' This pads the text to a 16-byte boundary with at least one zero byte after it.
                ' For example, 100 characters give _len 101 and 112 bytes.
                _len = abin.Length + 1
                ReDim Preserve abin(((_len + &H10) And &HFFFF0) - 1)
                abin(_len) = 0
                _len = abin.Length
                If Not bndata Is Nothing Then
                    ReDim Preserve abin(_len + bndata.Length - 1)
                    Array.Copy(bndata, 0, abin, _len, bndata.Length)
                End If
                ' _len is now the byte position where image data starts; it is stored in bytes
                ' 8-11.
                _len = abin.Length
                If Not bndata Is Nothing Then
                    ' Trimming to offset drops any image bytes not followed by a © line, so only
                    ' images with a boot record reach the package.
                    ReDim Preserve bin(offset - 1)
                    ReDim Preserve abin(_len + bin.Length - 1)
                    Array.Copy(bin, 0, abin, _len, bin.Length)
                End If
                'size
                ReDim Preserve abin(((abin.Length + &H10) And &HFFFF0) - 1)
                abin(8) = (_len >> 0) And &HFF
                abin(9) = (_len >> 8) And &HFF
                abin(10) = (_len >> 16) And &HFF
                abin(11) = (_len >> 24) And &HFF
                ' The length field excludes the four CRC bytes at the start.
                _len = abin.Length - 4
                abin(12) = (_len >> 0) And &HFF
                abin(13) = (_len >> 8) And &HFF
                abin(14) = (_len >> 16) And &HFF
                abin(15) = (_len >> 24) And &HFF
                ' Both size fields are written first so the CRC is taken on the final header;
                ' bytes 0-3 are only filled after it.
                _crc32 = CalculateCRC32(abin, 0, 4)
                abin(0) = (_crc32 >> 0) And &HFF
                abin(1) = (_crc32 >> 8) And &HFF
                abin(2) = (_crc32 >> 16) And &HFF
                abin(3) = (_crc32 >> 24) And &HFF
                ' High nibble is the low 4 bits of version character 1, low nibble those of
                ' character 3. For example, "2.3b" gives &H23.
                ver_byte = (AscW(Mid(str_APPver, 1, 1)) And &HF) << 4
                ver_byte = ver_byte + (AscW(Mid(str_APPver, 3, 1)) And &HF)
                Dim _res_fname_BIN As String = "FF" & str_testtest & byteHEX(ver_byte)
                ' The name is "FF", the test code, the version byte, then the byte of version
                ' character 4.
                _res_fname_BIN = _res_fname_BIN & byteHEX(CByte(AscW(Mid(str_APPver, 4, 1)))) & ".BIN"
                If (_nnd_str.Length > 4) Then
                    ' Packages built from a ...\HEX\ folder are written to the sibling ...\BIN\
                    ' folder.
                    If (Strings.Right(_nnd_str, 5) = "\HEX\") Then
                        _nnd_str = Mid(_nnd_str, 1, _nnd_str.Length - 5) & "\BIN\"
                    End If
                End If
                If System.IO.Directory.Exists(_nnd_str) = False Then
                    System.IO.Directory.CreateDirectory(_nnd_str)
                Else
                    If System.IO.File.Exists(_nnd_str & _res_fname_BIN) Then
                        ' Answering No leaves without writing anything.
                        If MsgBox("Replace file:" & vbCrLf & _nnd_str & _res_fname_BIN, MsgBoxStyle.YesNo) = MsgBoxResult.No Then GoTo finish
                        System.IO.File.Delete(_nnd_str & _res_fname_BIN)
                    End If
                End If
                System.IO.File.WriteAllBytes(_nnd_str & _res_fname_BIN, abin)
                ' The first 16 characters are the header placeholder, so they are left out of the
                ' summary.
                str_M = Mid(str_M, 17, str_M.Length - 16) & vbCrLf & _nnd_str & _res_fname_BIN
                MsgBox(str_M)
            End If
        End If
finish:
    End Sub

    ''' <summary>
    ''' Record layout: 0 command character, 1 NND, 2 MCU id, 3 flash, 4-7 left zero for the caller,
    ''' 8-11 size, 12-15 device offset, all little endian.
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
