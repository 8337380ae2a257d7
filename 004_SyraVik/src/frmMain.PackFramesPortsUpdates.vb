' Builds raw byte images for the bootloader and handles much of the main window's behaviour.
' arrCANcmd turns a textual CAN command template into a 16-byte message, filling node, find_CRIS
' and version placeholders. arrFWfile looks up an application's flash offset, size and MCU family
' in the xdocDB tables and loads the hex image into a buffer. The remaining handlers select the
' CAN server port, snap the form width to whole object panels through changesize, tile frmOBJ
' windows, and run a background update check whose result decides whether frmUpdater is shown.
' Settings such as ShowUpdate and Path_NND live in xdoc and are written back to xdocfilename when
' changed.
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Xml
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Encodes a CAN command template into a 16-byte message, or returns Nothing when a field fails
    ''' to parse. In the result, byte 0 is the template's first character, byte 1 the data byte
    ''' count, bytes 2-3 the delay, bytes 4-7 the identifier and bytes 8 onward the data, with
    ''' multi-byte fields little-endian. Placeholder nn takes _nnd_boot, cc takes find_CRIS of it,
    ''' xx becomes FF, and vv vv vv vv copies the four characters of _dev.Version.
    ''' </summary>
    Private Function arrCANcmd(ByVal _nnd_boot As Byte, ByVal _str As String, ByRef _dev As modBoot.BOOT_DEV_STRUCT) As Byte()
        Dim _msgCAN(15) As Byte
        Dim ind As Integer
        Dim cnt As Integer

        _msgCAN(0) = CByte(AscW(Mid(_str, 1, 1)))
        Dim sel As String

        ' The space-separated tokens are used only to read the delay from the fifteenth token,
        ' which must end in "ms".
        Dim part As String() = Split(_str, " ")
        'собираем CAN поля
        If Strings.Right(part(14), 2) <> "ms" Then
            Return Nothing
        End If
        Try
            ' The digits before the suffix become the delay; for "250ms" bytes 2 and 3 receive FA
            ' and 00.
            cnt = CShort(Strings.Left(part(14), part(14).Length - 2))
        Catch ex As Exception

            Return Nothing
        End Try
        _msgCAN(2) = CByte(cnt And &HFF)
        _msgCAN(3) = CByte((cnt >> 8) And &HFF)

        cnt = &H7
        Dim REF_UNSNUM As UInt32 = 0

        ' The identifier is read as four two-character fields at character positions 2, 4, 6 and
        ' 8, each shifted into REF_UNSNUM most significant first.
        For ind = &H2 To &H8 Step 2
            sel = Mid(_str, ind, 2)
            Select Case sel
                Case "xx"
                    REF_UNSNUM = REF_UNSNUM << 8
                    REF_UNSNUM = REF_UNSNUM Or &HFF
                Case "nn"
                    REF_UNSNUM = REF_UNSNUM << 8
                    REF_UNSNUM = REF_UNSNUM Or _nnd_boot
                Case "cc"
                    REF_UNSNUM = REF_UNSNUM << 8
                    REF_UNSNUM = REF_UNSNUM Or find_CRIS(_nnd_boot)
                Case Else
                    Try
                        REF_UNSNUM = REF_UNSNUM << 8
                        ' Any other field must be a two-digit hex value; a non-hex pair makes the
                        ' whole command invalid.
                        REF_UNSNUM = REF_UNSNUM Or CByte("&H" & sel)
                    Catch ex As Exception
                        Return Nothing
                    End Try
            End Select
        Next
        ' The assembled 32-bit value is shifted right by three before it is stored; for fields 12
        ' 34 56 78 the value 0x12345678 becomes 0x02468ACF, so bytes 4-7 receive CF 8A 46 02.
        REF_UNSNUM = REF_UNSNUM >> 3
        _msgCAN(4) = CByte((REF_UNSNUM >> 0) And &HFF)
        _msgCAN(5) = CByte((REF_UNSNUM >> 8) And &HFF)
        _msgCAN(6) = CByte((REF_UNSNUM >> 16) And &HFF)
        _msgCAN(7) = CByte((REF_UNSNUM >> 24) And &HFF)

        cnt = &H8
        Dim cntUNSCHAR As Byte = &H0
        ' Data fields start at character 13 and step by three (two characters plus a space),
        ' giving eight positions from 13 to 34; a "__" field ends the data early.
        For ind = &HD To &H22 Step 3
            sel = Mid(_str, ind, 2)
            Select Case sel
                Case "__"
                    Exit For
                Case "xx"
                    _msgCAN(cnt) = &HFF
                Case "nn"
                    _msgCAN(cnt) = _nnd_boot
                Case "cc"
                    _msgCAN(cnt) = find_CRIS(_nnd_boot)
                Case "vv"
                    ' A version placeholder must span four consecutive fields; it fills four bytes
                    ' and advances ind by 9 so that, with the loop's own step of 3, the next field
                    ' read is the one after the fourth vv.
                    sel = Mid(_str, ind, 12)
                    If sel = "vv vv vv vv " Then
                        ' Only a version of exactly four characters is accepted; otherwise the
                        ' whole command is rejected.
                        If _dev.Version <> Nothing AndAlso _dev.Version.Length = 4 Then
                            _msgCAN(cnt + &H0) = CByte(AscW(Mid(_dev.Version, 1, 1)))
                            _msgCAN(cnt + &H1) = CByte(AscW(Mid(_dev.Version, 2, 1)))
                            _msgCAN(cnt + &H2) = CByte(AscW(Mid(_dev.Version, 3, 1)))
                            _msgCAN(cnt + &H3) = CByte(AscW(Mid(_dev.Version, 4, 1)))
                            cnt += 4
                            cntUNSCHAR += 4
                            ind += 9
                            Continue For
                        Else
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If
                Case Else
                    Try
                        _msgCAN(cnt) = CByte("&H" & sel)
                    Catch ex As Exception
                        Return Nothing
                    End Try
            End Select
            cnt += 1
            cntUNSCHAR += 1
        Next
        ' Byte 1 records how many data bytes were filled, counting each version character
        ' separately.
        _msgCAN(1) = cntUNSCHAR

        Return _msgCAN
    End Function

    ''' <summary>
    ''' Builds the flash image for one node and part. Only "APP" does work: BOOT, DATA or any other
    ''' selector returns a single zero byte and leaves _dev unchanged. For APP, the node's NND
    ''' record leads to its PROG record, which gives start address and size, and to its MCU record,
    ''' whose model picks the hex loader that fills the buffer and returns the real image size.
    ''' </summary>
    Private Function arrFWfile(ByVal _nnd_boot As Byte, ByVal _srtDEV As String, ByRef _dev As modBoot.BOOT_DEV_STRUCT) As Byte()

        Dim i_Ind_NND, i_Ind_PROG, i_Ind_MCU As Xml.Linq.XElement
        Dim str_mcu_model As String = ""

        Dim buf_img(0) As Byte
        Dim SelectPart As String = _srtDEV


        Select Case SelectPart
            Case "BOOT"
            Case "DATA"
            Case "APP"
                ' Copies the application path into App_hex before the hex loader is called.
                App_hex.Text = Path_APP_NND.Text
                ' The buffer is always 0x400000 bytes (4 MiB), whatever size the PROG record
                ' gives.
                ReDim buf_img(&H00400000 - 1)
                _dev.flash = 2
                _dev.crc = True
                Try
                    ' Only the first NND element whose NND_Number matches the node is used; the
                    ' Try blocks have empty Finally parts, so XML errors such as a missing Table
                    ' element still reach the caller.
                    For Each i_Ind_NND In xdocDB.Element("Table").Element("NND").Elements("Element")
                        If i_Ind_NND.Elements("NND_Number").Value = CStr(_nnd_boot) Then
                            Try
                                For Each i_Ind_PROG In xdocDB.Element("Table").Element("PROG").Elements("Element")
                                    If i_Ind_PROG.Elements("ID_PROG").Value = i_Ind_NND.Elements("NND_PROG").Value Then
                                        ' Val reads leading numeric text, so a non-numeric field
                                        ' yields 0 rather than an exception.
                                        _dev.offset = Val(i_Ind_PROG.Elements("PROG_AdrStartAPP").Value)
                                        _dev.size = Val(i_Ind_PROG.Elements("PROG_SizeAPP").Value)
                                        Exit For
                                    End If
                                Next
                            Finally

                            End Try

                            Try
                                For Each i_Ind_MCU In xdocDB.Element("Table").Element("MCU").Elements("Element")
                                    ' When no MCU record matches, the model stays empty and no
                                    ' loader runs below.
                                    If i_Ind_MCU.Elements("ID_MCU").Value = i_Ind_NND.Elements("NND_MCU").Value Then
                                        str_mcu_model = i_Ind_MCU.Elements("MCU_Model").Value
                                        Exit For
                                    End If
                                Next
                            Finally

                            End Try

                            Exit For
                        End If
                    Next
                Finally

                End Try


                ' Offsets above 0xFFFFFF, past 24 bits, set remap; 0x1000000 sets it while
                ' 0xFFFFFF does not.
                If _dev.offset > &HFFFFFF Then
                    _dev.remap = True
                Else
                    _dev.remap = False
                End If


                ' ARM-family models and F040 use different hex loaders, and the loader's return
                ' value replaces the size read from PROG; an unrecognised model leaves the zeroed
                ' buffer and the PROG size in place.
                Select Case str_mcu_model
                    Case "ARM7", "C_M3", "C_M4", "C_M7"
                        _dev.size = modBoot.BOOT_ARM_HexToArray(buf_img, _dev, True)
                    Case "F040"
                        _dev.size = modBoot.BOOT_C51_HexToArray(buf_img, _dev, True)
                End Select

        End Select
        Return buf_img
    End Function

    ''' <summary>
    ''' Double-clicking the status strip clears the status message.
    ''' </summary>
    Private Sub StatusStrip1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusStrip1.DoubleClick
        StatusPanelLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Each port item selects one CAN server port, keeps the four menu items mutually exclusive by
    ''' clearing the other checks, and then raises the reconnect event through evCAN.
    ''' </summary>
    Private Sub MenuItem_Port10002_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Port10002.Click
        PORT_NUM_CAN_SERVER = 10002
        MenuItem_Port10002.Checked = True
        MenuItem_Port10012.Checked = False
        MenuItem_Port10022.Checked = False
        MenuItem_Port10032.Checked = False

        evCAN.CauseEvent_evReconnectCAN(0)

    End Sub

    Private Sub MenuItem_Port10012_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Port10012.Click
        PORT_NUM_CAN_SERVER = 10012
        MenuItem_Port10002.Checked = False
        MenuItem_Port10012.Checked = True
        MenuItem_Port10022.Checked = False
        MenuItem_Port10032.Checked = False

        evCAN.CauseEvent_evReconnectCAN(0)

    End Sub

    Private Sub MenuItem_Port10022_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Port10022.Click
        PORT_NUM_CAN_SERVER = 10022
        MenuItem_Port10002.Checked = False
        MenuItem_Port10012.Checked = False
        MenuItem_Port10022.Checked = True
        MenuItem_Port10032.Checked = False

        evCAN.CauseEvent_evReconnectCAN(0)

    End Sub

    Private Sub MenuItem_Port10032_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Port10032.Click
        PORT_NUM_CAN_SERVER = 10032
        MenuItem_Port10002.Checked = False
        MenuItem_Port10012.Checked = False
        MenuItem_Port10022.Checked = False
        MenuItem_Port10032.Checked = True

        evCAN.CauseEvent_evReconnectCAN(0)

    End Sub

    Private Sub CheckBox_AllCAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_AllCAN.CheckedChanged
        ' The interface combo box is usable only while the all-interfaces box is unchecked.
        ComboBox_SelCAN.Enabled = CheckBox_AllCAN.Checked = False
        ' Checking the box sets ID_CAN_INTERFACE to -1; unchecking it does not change
        ' ID_CAN_INTERFACE.
        If CheckBox_AllCAN.Checked Then
            ID_CAN_INTERFACE = -1
        End If
    End Sub

    Private Sub MenuItem_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Recomputes control widths and horizontal positions from the current form width using fixed
    ''' pixel margins. It ends by clearing can_resize, which re-arms frmMain_Resize for the next
    ''' pass.
    ''' </summary>
    Private Sub changesize()
        TabControl1.Width = Me.Size.Width - 10 - 8
        SplitContainer1.Width = Me.Size.Width - 6 - 6
        GroupBox_CAN.Width = Me.Size.Width - 6 - 6 - 12
        Button_CAN_FORM.Left = Me.Size.Width - 6 - 6 - 12 - 16 - 8
        ComboBox_SelCAN.Left = Button_CAN_FORM.Left - ComboBox_SelCAN.Width
        GroupBox_CRIS_NND.Width = Me.Size.Width - 6 - 6 - 12
        ComboBox_CRIS.Width = Me.Size.Width - 6 - 6 - 12 - 12
        ' ComboBox_NND takes 1/2.5, that is 40 percent, of ComboBox_CRIS's width, and the numeric
        ' box and chip-mode label follow it with 2-pixel gaps.
        ComboBox_NND.Width = ComboBox_CRIS.Width / 2.5
        NumericUpDown_NND.Left = ComboBox_NND.Width + ComboBox_NND.Left + 2
        Label_ChipMode.Left = NumericUpDown_NND.Left + NumericUpDown_NND.Width + 2
        btnClientBuffFree.Left = Size.Width - 20 - btnClientBuffFree.Width

        CheckedListBox_NND.Width = Me.Size.Width - 6 - 6 - 12

        GroupBox_MCU.Width = TabControl1.Width - 10
        Button_PrgProg.Width = GroupBox_MCU.Width - 8
        Button_PrgBoot.Width = GroupBox_MCU.Width - 8
        CheckBox_GoBoot.Left = GroupBox_MCU.Width - CheckBox_GoBoot.Width - 4

        ComboBox_ModelCheck.Width = TabControl1.Width - 8

        CheckListOBJ.Width = TabControl1.Width - 8


        GroupBox_FiltrMess.Width = TabControl1.Width - 10
        ListBox_LOG.Width = TabControl1.Width - 10
        CheckBox_FiltrOBJ.Left = GroupBox_FiltrMess.Width - CheckBox_FiltrCRIS.Width - 4
        ComboBox_FiltrMess.Width = GroupBox_FiltrMess.Width - 12
        CheckBox_FiltrCRIS.Left = GroupBox_FiltrMess.Width - CheckBox_FiltrCRIS.Width - 4

        GroupBox_NND_Boot.Width = TabControl1.Width - 10
        Button_LoadCheckedNND.Width = GroupBox_NND_Boot.Width - 20
        Button_LoadSelectNND.Width = GroupBox_NND_Boot.Width - 20
        Button_LoadAllNND.Width = GroupBox_NND_Boot.Width - 20
        Button_StopMultiLoad.Width = GroupBox_NND_Boot.Width - 20

        can_resize = False
    End Sub

    ''' <summary>
    ''' can_resize acts as a reentrancy guard: assigning Me.Width below raises Resize again, and the
    ''' nested call does nothing because the flag stays True until changesize clears it.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If can_resize = False Then
            can_resize = True
            ' While the object panels are shown, the width snaps to one, two or three panel
            ' widths. With width_area 300 and border 5, a width of 590 lies between 560 and 604,
            ' so it snaps to 604 with ControlOBJ2 shown.
            If ControlOBJ.Visible = True Then
                ' Anything narrower than one panel plus 14 borders collapses to a single panel and
                ' hides the second.
                If Me.Width < (width_area + 14 * border) Then
                    Me.Width = width_area
                    ControlOBJ2.Visible = False
                End If
                If Me.Width < (width_area * 2 + border * 8) And Me.Width > (width_area * 2 + 4) Then
                    Me.Width = width_area * 2 + 4
                    ControlOBJ2.Visible = True
                    ControlOBJ3.Visible = False
                End If
                If Me.Width < (width_area * 2 + 4) And Me.Width > (width_area * 2 - border * 8) Then
                    Me.Width = width_area * 2 + 4
                    ControlOBJ2.Visible = True
                End If
                If Me.Width <= (width_area * 3) And Me.Width > (width_area * 3 - border * 8) Then
                    Me.Width = width_area * 3
                    ControlOBJ3.Visible = True
                    ControlOBJ2.Visible = True
                End If
            End If

            changesize()
        End If

    End Sub

    Private Sub frmMain_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        current_width = Me.Width
    End Sub

    Private Sub frmMain_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

    End Sub

    ''' <summary>
    ''' Double-clicking the first tab toggles the three object panels. Showing them moves
    ''' ComboBox_ModelCheck and CheckListOBJ down by ControlOBJ.Height and raises Panel2MinSize by
    ''' the same height; hiding reverses both, so the two branches must stay symmetric or the
    ''' controls drift on repeated toggles.
    ''' </summary>
    Private Sub TabControl1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.DoubleClick
        If TabControl1.SelectedIndex = 0 Then
            If ControlOBJ.Visible = False Then
                ' The node list height is captured before the panels appear and re-applied as
                ' SplitterDistance after Panel2MinSize grows, keeping the upper list at its
                ' previous height.
                Dim _height As Integer = CheckedListBox_NND.Height


                ControlOBJ.Visible = True
                ControlOBJ2.Visible = True
                ControlOBJ3.Visible = True

                SplitContainer1.Panel2MinSize = 8 * border + ComboBox_ModelCheck.Height + check_nnd_min_lines * check_nnd_height + ControlOBJ.Height
                SplitContainer1.SplitterDistance = _height
                CheckListOBJ.Height = TabControl1.ClientSize.Height - ComboBox_ModelCheck.Height - ControlOBJ.Height - fix_height
                ComboBox_ModelCheck.Top = ComboBox_ModelCheck.Top + ControlOBJ.Height
                CheckListOBJ.Top = CheckListOBJ.Top + ControlOBJ.Height

                ' The width is then snapped down to the panel count that fits: below two panels
                ' only the first stays visible, and between two and three the third is hidden.
                If Me.Width < (width_area * 2 + 4) Then
                    Me.Width = width_area
                    ControlOBJ2.Visible = False
                    ControlOBJ3.Visible = False
                End If

                If Me.Width < (width_area * 3) And Me.Width > (width_area * 2 + 4) Then
                    Me.Width = width_area * 2 + 4
                    ControlOBJ3.Visible = False
                End If

            Else
                ControlOBJ.Visible = False
                ControlOBJ2.Visible = False
                ControlOBJ3.Visible = False
                ComboBox_ModelCheck.Top = ComboBox_ModelCheck.Top - ControlOBJ.Height
                CheckListOBJ.Top = CheckListOBJ.Top - ControlOBJ.Height
                CheckListOBJ.Height = TabControl1.ClientSize.Height - ComboBox_ModelCheck.Height - fix_height
                SplitContainer1.Panel2MinSize = 8 * border + ComboBox_ModelCheck.Height + check_nnd_min_lines * check_nnd_height
            End If
        End If

    End Sub


    ''' <summary>
    ''' Tiles all frmOBJ windows in rows. The first pass finds the one nearest the screen origin by
    ''' straight-line distance and uses it as the anchor. The second pass lays windows out left to
    ''' right from there, 2*border apart, wraps to a new row before a window would pass the right
    ''' edge of the primary working area, and returns to the anchor row when the next row would pass
    ''' the bottom.
    ''' </summary>
    Private Sub sortAllObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sortAllObj.Click

        ' This default is replaced by the first frmOBJ found; with no such forms both loops do
        ' nothing.
        Dim locatioToEndLeft As Point = New Point(300, 50)

        Dim locationNextForm As Point = locatioToEndLeft

        Dim distance As Double = 0

        Dim cntObj As Integer = 0

        For Each f As Form In Application.OpenForms
            If f.Name = "frmOBJ" Then
                If cntObj = 0 Then
                    locatioToEndLeft = f.Location
                End If
                cntObj = cntObj + 1
                distance = Math.Sqrt(Math.Pow(locatioToEndLeft.X, 2) + Math.Pow(locatioToEndLeft.Y, 2))

                If Math.Sqrt(Math.Pow(f.Location.X, 2) + Math.Pow(f.Location.Y, 2)) <= distance Then
                    ' The anchor is stored shifted left by 2*border, and the start point one form
                    ' width further left, so the first placement lands exactly on the nearest
                    ' window: with it at (100, 50), width 200 and border 2, the start is (-104,
                    ' 50) and the first form goes to -104 + 200 + 4 = 100.
                    locatioToEndLeft = New Point(f.Location.X - 2 * border, f.Location.Y)
                    locationNextForm = New Point(locatioToEndLeft.X - f.Width, locatioToEndLeft.Y)
                End If

            End If
        Next

        For Each f As Form In Application.OpenForms
            If f.Name = "frmOBJ" Then
                f.Location = New Point(locationNextForm.X + f.Width + 2 * border, locationNextForm.Y)
                locationNextForm = f.Location

                ' Wrapping checks for room for one more window after this one; the next row starts
                ' at the anchor window's original X, one form height plus 2*border lower.
                If locationNextForm.X + f.Width * 2 > Screen.PrimaryScreen.WorkingArea.Width Then
                    locationNextForm.X = locatioToEndLeft.X - f.Width
                    locationNextForm.Y = locationNextForm.Y + f.Height + 2 * border
                    If locationNextForm.Y + f.Height > Screen.PrimaryScreen.WorkingArea.Height Then
                        locationNextForm.Y = locatioToEndLeft.Y
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Switching to the first tab snaps the width to the panel count that fits, as the double-click
    ''' handler does, and a width of three panels shows both extra panels; this runs whether or not
    ''' ControlOBJ is visible.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            If Me.Width < (width_area * 2 + 4) Then
                Me.Width = width_area
                ControlOBJ2.Visible = False
                ControlOBJ3.Visible = False
                Return
            End If

            If Me.Width < (width_area * 3) And Me.Width > (width_area * 2 + 4) Then
                Me.Width = width_area * 2 + 4
                ControlOBJ3.Visible = False
                Return
            End If

            ControlOBJ2.Visible = True
            ControlOBJ3.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Starts the update check unless the ShowUpdate setting in xdoc is 0. The request runs in
    ''' CheckVersion on a BackgroundWorker so the window is not blocked, and ShowUpdateMessage
    ''' handles the result when the worker completes; any error while starting the worker is
    ''' ignored.
    ''' </summary>
    Private Sub CheckForUpdates()
        For Each _element As Xml.Linq.XElement In xdoc.Element("Table").Elements("Element")
            If _element.Element("Name").Value = "ShowUpdate" Then
                If _element.Element("Value").Value = 0 Then
                    Return
                End If
            End If
        Next

        Try
            Dim StatusWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker()

            AddHandler StatusWorker.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf CheckVersion)
            AddHandler StatusWorker.RunWorkerCompleted, New System.ComponentModel.RunWorkerCompletedEventHandler(AddressOf ShowUpdateMessage)
            StatusWorker.RunWorkerAsync()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckVersion(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim cururl As String
            ' The beta query is added only when the version string contains "beta".
            If "0.1.24".Contains("beta") Then
                cururl = UPDATE_HOST & "/api/app/cbu?beta=1"
            Else
                cururl = UPDATE_HOST & "/api/app/cbu"
            End If
            ' The response body is parsed as a single JSON token and handed to the completion
            ' handler through e.Result.
            Dim ResponseStream As Stream = WebRequest.Create(cururl).GetResponse.GetResponseStream
            Dim sr As StreamReader = New StreamReader(ResponseStream)
            Dim json As New JsonTextReader(sr)
            Dim result As Object = JToken.ReadFrom(json)
            ' Closing the response frees its connection for the updater's requests (two a host).
            sr.Close()
            e.Result = result
        Catch ex As Exception
            ' On any network or parse failure the result is PROGRESS_BAR.W_ERR instead of a
            ' JToken, so SelectToken in ShowUpdateMessage fails and its catch ends the handler
            ' silently.
            e.Result = PROGRESS_BAR.W_ERR
        End Try
    End Sub

    ''' <summary>
    ''' Compares two dotted versions field by field and returns 0 when the server's is newer, 1 when
    ''' they are equal and 2 when the current one is newer. Each version needs three numeric parts
    ''' that fit Int16, and a " beta" suffix on the current version is stripped first. For server
    ''' 0.2.3 against 0.1.24 both first parts are 0, the middle parts 2 and 1 decide, and the result
    ''' is 0.
    ''' </summary>
    Private Function compareversions(ByVal serverversion As String, ByVal currversion As String) As Integer
        Dim result As Integer
        Dim serverversionint As Integer
        Dim currversionint As Integer

        currversion = currversion.Replace(" beta", "")

        serverversionint = Convert.ToInt16(serverversion.Remove(serverversion.IndexOf("."), serverversion.Length - serverversion.IndexOf(".")))
        currversionint = Convert.ToInt16(currversion.Remove(currversion.IndexOf("."), currversion.Length - currversion.IndexOf(".")))
        If (serverversionint > currversionint) Then
            result = 0
        ElseIf (serverversionint < currversionint) Then
            result = 2
        ElseIf (serverversionint = currversionint) Then
            ' The middle field is the text between the first and last dots; Mid is 1-based, hence
            ' the +2 after the zero-based IndexOf.
            serverversionint = Convert.ToInt16(Mid(serverversion, serverversion.IndexOf(".") + 2, serverversion.LastIndexOf(".") - serverversion.IndexOf(".") - 1))
            currversionint = Convert.ToInt16(Mid(currversion, currversion.IndexOf(".") + 2, currversion.LastIndexOf(".") - currversion.IndexOf(".") - 1))
            If (serverversionint > currversionint) Then
                result = 0
            ElseIf (serverversionint < currversionint) Then
                result = 2
            ElseIf (serverversionint = currversionint) Then
                ' The last field is everything after the last dot, so 24 and 3 compare
                ' numerically, not as text.
                serverversionint = Convert.ToInt16(serverversion.Remove(0, serverversion.LastIndexOf(".") + 1))
                currversionint = Convert.ToInt16(currversion.Remove(0, currversion.LastIndexOf(".") + 1))
                If (serverversionint > currversionint) Then
                    result = 0
                ElseIf (serverversionint < currversionint) Then
                    result = 2
                ElseIf (serverversionint = currversionint) Then
                    result = 1
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs when the worker completes. Reads app.release.version from the JSON and compares it with
    ''' the built-in current version 0.1.24.
    ''' </summary>
    Private Sub ShowUpdateMessage(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            Dim serverversion As String = e.Result.SelectToken("app").SelectToken("release").Value(Of String)("version")
            Dim state As Integer = compareversions(serverversion, "0.1.24")
            Select Case state
                ' A newer server version clears ShowUpdate and saves the settings before showing
                ' the updater, so the prompt appears once and later CheckForUpdates calls return
                ' early.
                Case 0
                    For Each _element As Xml.Linq.XElement In xdoc.Element("Table").Elements("Element")
                        Dim name As String = _element.Element("Name").Value
                        If name = "ShowUpdate" Then
                            _element.Element("Value").Value = 0
                        End If
                        xdoc.Save(xdocfilename)
                    Next
                    Dim frm As frmUpdater
                    frm = New frmUpdater
                    frm.ShowDialog()
                Case 1 'equals
                Case 2 'good version
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' F1 opens help.chm from the application's startup folder, the same file the Help menu opens.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Help.ShowHelp(Me, Application.StartupPath & "\help.chm")
        End Select
    End Sub

    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Else
        End Select
    End Sub


    Private Sub mnuOpenNNDdir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenNNDdir.Click
        ChooseNNDdir()


    End Sub

    ''' <summary>
    ''' Lets the user pick the NND application directory and stores it as the Path_NND setting. The
    ''' dialog starts at the saved path when one is set. Errors while reading settings appear in a
    ''' message box, but errors while saving are not caught here and skip the confirmation message.
    ''' </summary>
    Private Sub ChooseNNDdir()
        Dim fd As FolderBrowserDialog

        fd = New FolderBrowserDialog()
        fd.ShowNewFolderButton = False
        fd.Description = "You need to choose directory with NND APP files"
        Try
            For Each _element As Xml.Linq.XElement In xdoc.Element("Table").Elements("Element")
                Dim name As String = _element.Element("Name").Value
                If name = "Path_NND" Then
                    If _element.Element("Value").Value <> Nothing Then
                        fd.SelectedPath = _element.Element("Value").Value
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If fd.ShowDialog() = DialogResult.OK Then
            Try
                For Each _element As Xml.Linq.XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = _element.Element("Name").Value
                    If name = "Path_NND" Then
                        _element.Element("Value").Value = fd.SelectedPath
                    End If
                    xdoc.Save(xdocfilename)
                Next
            Finally
            End Try
            MsgBox("Path for NND directory was succesfully updated", MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Help.ShowHelp(Me, Application.StartupPath & "\help.chm")
    End Sub

    ''' <summary>
    ''' Switches ENABLE_FEATURES, ENABLE_RELOCATION and ENABLE_AUTOLOAD_APP together, so after a
    ''' click all three hold one value, and updates the menu text and toolbar icon to match.
    ''' </summary>
    Private Sub mnuObjectEnableFeatures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuObjectEnableFeatures.Click
        If ENABLE_FEATURES Then
            ENABLE_FEATURES = False
            ENABLE_RELOCATION = False
            ENABLE_AUTOLOAD_APP = False
            mnuObjectEnableFeatures.Text = "Enable features"
            tsbApp.Image = My.Resources.Resources.cross
        Else
            ENABLE_FEATURES = True
            ENABLE_RELOCATION = True
            ENABLE_AUTOLOAD_APP = True
            tsbApp.Image = My.Resources.Resources.verify
            mnuObjectEnableFeatures.Text = "Disable features"
        End If
    End Sub
End Class
