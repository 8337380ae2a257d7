' Handlers for the main form's menus, the NND list and the option checkboxes. They read and write
' two XML documents: xdoc holds settings and xdocDB holds NND records. Choosing an item in the NND
' list moves NumericUpDown_NND to that NND, and ticking an item stores a filter flag both in
' xdocDB and in arrCAN. The chip menu items send ISP and smart-boot commands over CAN through
' hwCAN, and every step is skipped once bTimeOut is True, so the first timeout ends the sequence.
' Form load reads the auto-hide settings from xdoc before it sets up the menu, turns on auto-hide
' and starts the mouse timer.
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.IO
Imports System.Runtime.CompilerServices
Imports SeldeNor.SyraVik.utils
Imports SeldeNor.SyraVik.canreg

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "NND Wnd"

    ''' <summary>
    ''' A left click sets valid_check, which CheckedListBox_NND_ItemCheck reads next. Only a click
    ''' whose X is within ItemHeight pixels of the left edge may toggle the check. For example, with
    ''' ItemHeight 16, X=10 allows the toggle and X=40 reverts it. A right click leaves valid_check
    ''' as it was.
    ''' </summary>
    Private Sub CheckedListBox_NND_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox_NND.MouseDown
        Dim TL As New System.Drawing.Point(e.X, e.Y)

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If e.X > CheckedListBox_NND.ItemHeight Then
                    valid_check = False
                Else
                    valid_check = True
                End If

            Case Windows.Forms.MouseButtons.Right

        End Select

        ' IndexFromPoint returns -1 when no item is under the pointer, which clears the selection.
        ' A changed index raises SelectedIndexChanged.
        CheckedListBox_NND.SelectedIndex = CheckedListBox_NND.IndexFromPoint(TL)

        ' The first context menu entry is hidden when no item is selected.
        If CheckedListBox_NND.SelectedIndex = -1 Then
            CheckedListBox_NND.ContextMenu.MenuItems(0).Visible = False
        Else
            CheckedListBox_NND.ContextMenu.MenuItems(0).Visible = True
        End If

    End Sub

    Private Sub CheckedListBox_CAN_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox_NND.MouseUp

    End Sub

    ''' <summary>
    ''' The first two characters of the selected item are read as a hex NND, so "1A..." gives 26.
    ''' InitWorkFiles runs at the end of every path except the early exit after a failed parse.
    ''' </summary>
    Private Sub CheckedListBox_NND_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox_NND.SelectedIndexChanged
        ' The Static bInit keeps its value between calls. It is cleared while the ValueChanged
        ' handler is called by hand, so a nested call of this handler does not call it again.
        Static bInit As Boolean = True
        Dim _nnd As Byte

        If CheckedListBox_NND.SelectedIndex = -1 Then
            GroupBox_MCU.Enabled = False
            CheckListOBJ.Clear()
        Else
            Try
                ' The "&H" prefix makes VB convert the two characters as hex. Text that is not hex
                ' throws and falls into the Catch.
                _nnd = "&H" & Strings.Left(CheckedListBox_NND.SelectedItem, 2)
            Catch ex As Exception
                ' Resetting the selection to -1 raises this handler again, which disables
                ' GroupBox_MCU and clears CheckListOBJ.
                CheckedListBox_NND.SelectedIndex = -1
                Exit Sub
            End Try
            GroupBox_MCU.Enabled = True

            If NumericUpDown_NND.Value <> _nnd Then
                Try
                    ' Setting Value raises ValueChanged when the value really changes. A value
                    ' outside the control's Minimum and Maximum throws and is ignored.
                    NumericUpDown_NND.Value = _nnd
                Catch ex As Exception

                End Try
            Else
                ' When the value is already equal, no ValueChanged fires, so the handler is called
                ' directly so the NND selection still takes effect.
                If bInit Then
                    bInit = False
                    NumericUpDown_NND_ValueChanged(Me, EventArgs.Empty)
                    bInit = True
                End If
            End If
        End If

        InitWorkFiles()

    End Sub

    ''' <summary>
    ''' The record updated is the one for g_XAF.NND, not the item at e.Index. The NND_Number text is
    ''' compared with the decimal form, so NND 26 matches "26". Only the first match is changed.
    ''' </summary>
    Private Sub CheckedListBox_NND_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox_NND.ItemCheck
        If Not valid_check Then
            ' A click outside the check area, as set by MouseDown, keeps the old state.
            e.NewValue = e.CurrentValue
            Exit Sub
        End If

        For Each _elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
            If _elem.Elements("NND_Number").Value = CStr(g_XAF.NND) Then

                Select Case e.NewValue

                    Case CheckState.Checked
                        _elem.Elements("NND_Filter").Value = True
                        xdocDB.Save(xdocDBfilename)
                        arrCAN(g_can).arrNND(g_XAF.NND).Filter_NND = True

                    Case CheckState.Unchecked
                        _elem.Elements("NND_Filter").Value = False
                        xdocDB.Save(xdocDBfilename)
                        arrCAN(g_can).arrNND(g_XAF.NND).Filter_NND = False

                    ' Indeterminate clears only the flag in memory; the database file is not
                    ' saved.
                    Case CheckState.Indeterminate
                        arrCAN(g_can).arrNND(g_XAF.NND).Filter_NND = False

                End Select
                Exit For
            End If
        Next

    End Sub

#End Region

#Region "checkboxes"
    '*****************************
    '***** CheckBox Event ********
    '*****************************

    Private Sub CheckBox_All_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_All.CheckedChanged
        isAll = CheckBox_All.Checked
    End Sub

    Private Sub CheckBox_ViewMess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_ViewMess.CheckedChanged
        isViewMess = CheckBox_ViewMess.Checked
    End Sub

    Private Sub CheckBox_StartApp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_StartApp.CheckedChanged
        isStartApp = CheckBox_StartApp.Checked
    End Sub

    Private Sub CheckBox_GoBoot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_GoBoot.CheckedChanged
        isGoBoot = CheckBox_GoBoot.Checked
    End Sub

#End Region

#Region "MainMenu"

    Private Sub tsbPushPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_AlwaysOnTop.Click
        ' The new state is the opposite of the menu check.
        Dim _val As Boolean = Not MenuItem_AlwaysOnTop.Checked
        SetOnTop(_val)
    End Sub

    ''' <summary>
    ''' Every settings entry named exactly "OlwaysOnTop" gets the value. The file is saved even when
    ''' no entry matches.
    ''' </summary>
    Friend Sub SetOnTop(ByVal _val As Boolean)
        Me.TopMost = _val
        MenuItem_AlwaysOnTop.Checked = _val
        For Each element As XElement In xdoc.Element("Table").Elements("Element")
            Dim name As String = element.Element("Name").Value
            Select Case name
                Case "OlwaysOnTop"
                    element.Element("Value").Value = _val
            End Select
        Next
        xdoc.Save(xdocfilename)
    End Sub

    Private Sub MenuItem_Analizer_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Analizer.Click
        Dim frm_Analizer_ As New SyraVik.frmAnalizer
        frm_Analizer_.Show()
    End Sub

    Private Sub MenuItem_RemoteUpdate_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_RemoteUpdate.Click

    End Sub

    Private Sub MenuItem_ChipModeSmart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipModeSmart.Click
        Go_ModeSmart()
        ' ChipInit is enabled only after ISP mode is entered successfully.
        MenuItem_ChipInit.Enabled = False
    End Sub

    Private Sub MenuItem_ChipModeISP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipModeISP.Click
        If Go_ModeISP() = _OK Then MenuItem_ChipInit.Enabled = True
    End Sub

    ''' <summary>
    ''' Refuses NND 0 and 255. g_XAF.NND is set to 255 and CRIS to 0 for the duration of the steps.
    ''' Make_New_XAF(255, old) builds an XAF from the old NND's database record but with NND 255.
    ''' Then the old NND and CRIS are written at XAF bytes &amp;H1F and &amp;H20, with 0 as the
    ''' first argument. Both values are restored at the end on every path.
    ''' </summary>
    Private Sub MenuItem_ChipInitNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipInitNew.Click
        Dim _can As Byte = g_can
        Const _crc As Byte = 255
        Const _nnd As Byte = 0
        Dim _old_NND As Byte
        Dim _old_CRIS As Byte
        Dim _mess As String
        Dim _view As Boolean

        If (g_XAF.NND = 255) Or (g_XAF.NND = 0) Then
            _mess = "No set NND ..."
            _view = True
            PrintMessage(_mess, "RED", _view)
            Exit Sub
        End If

        _old_NND = g_XAF.NND
        g_XAF.NND = 255
        _old_CRIS = g_XAF.CRIS
        g_XAF.CRIS = 0

        ' Any result other than _OK, which includes 1 for a missing record and 2 for a database
        ' error, sets bTimeOut so the remaining steps are skipped.
        If Make_New_XAF(g_XAF.NND, _old_NND) <> _OK Then bTimeOut = True

        ' bTimeOut is never cleared in this method, so a True left from an earlier operation skips
        ' every step and leads to the BAD message.
        If Not bTimeOut Then ISP_WR_XAF_BYTE(_nnd, &H1F, _old_NND)
        If Not bTimeOut Then ISP_WR_XAF_BYTE(_nnd, &H20, _old_CRIS)

        If Not bTimeOut AndAlso ISP_MAKE_BOOT(_crc, _nnd) = _OK Then
            ' g_XAF.NND is still 255 at this point, so the text is "FF - NEW". Right("0" & Hex(n),
            ' 2) pads to two digits, so 5 gives "05".
            _mess = Strings.Right("0" & Hex(g_XAF.NND), 2) & " - NEW "
            PrintMessage(_mess, "DarkGray", True)
            ISP_GO_SMART_BOOT()
            NewChipMode(ChipMode.none)
        Else
            _mess = Strings.Right("0" & Hex(g_XAF.NND), 2) & " - BAD "
            PrintMessage(_mess, "Red", True)
        End If

        g_XAF.NND = _old_NND
        g_XAF.CRIS = _old_CRIS

    End Sub


    ''' <summary>
    ''' Runs only in ISP mode. The chip is removed from the list first. Then it is erased, fixed
    ''' values are written to XAF bytes &amp;H30, &amp;H31, &amp;H60 and &amp;H61, bytes &amp;H1C
    ''' through &amp;H28 are set to &amp;HFF, and the hardware byte is written. Each write happens
    ''' only while bTimeOut is False.
    ''' </summary>
    Private Sub MenuItem_ChipInitClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipInitClear.Click
        Dim _mess As String
        Dim _view As Boolean
        If byteChipMode <> ChipMode.ISP Then
            _mess = "No ISP mode ..."
            _view = True
            PrintMessage(_mess, "RED", _view)
            Exit Sub
        End If

        RemoveChip(g_XAF.NND)
        _mess = "Wait ..."
        _view = True
        PrintMessage(_mess, "DarkGray", _view)

        If Not bTimeOut Then ISP_CHIP_ERASE(g_XAF.CRIS)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H30, &H58)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H31, &HD7)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H60, &HF7)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H61, &HFF)  ' erase chip

        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H1C, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H1D, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H1E, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H1F, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H20, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H21, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H22, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H23, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H24, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H25, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H26, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H27, &HFF)  ' erase chip
        If Not bTimeOut Then ISP_WR_XAF_BYTE(g_XAF.CRIS, &H28, &HFF)  ' erase chip

        If Not bTimeOut Then ISP_WR_HARDWARE_BYTE(g_XAF.CRIS, &HF8)  'set security byte

        If Not bTimeOut Then
            ' can_arr is filled with 3, 1 and the high and low bytes of _AdrAtmelBoot. Its first
            ' four bytes are sent so the chip restarts in smart boot. The success message is shown
            ' only if no step timed out.
            MacroArrData(3, 1, HByte(_AdrAtmelBoot), Lbyte(_AdrAtmelBoot), 0, 0, 0, 0) 'FOR RESET : GO TO SmartBoot
            hwCAN.SendCanMsg(g_can, g_id_ISP(4), 0, 4, can_arr)
            _mess = "Chip clear succesfull"
            _view = True
            PrintMessage(_mess, "DarkGray", _view)
        End If
    End Sub

    ''' <summary>
    ''' No mode check is made here before the boot is written.
    ''' </summary>
    Private Sub MenuItem_ChipPrgBoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipPrgBoot.Click
        RemoveChip(g_XAF.NND)
        ISP_MAKE_BOOT(g_XAF.NND, g_XAF.CRIS)
    End Sub

    Private Sub MenuItem_ChipPrgFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipPrgFlash.Click
        If Go_ModeISP() = _OK Then
            ' Flash is programmed from g_HexFile only after ISP mode is entered successfully.
            HEX_2_FLASH(TypeFlash._FLASH, g_HexFile, "")
        End If
    End Sub

    Private Sub MenuItem_ChipPrgXAF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipPrgXAF.Click
        ' Passing 255 makes Make_New_XAF use the current NND's own record. The result is not
        ' checked.
        Make_New_XAF(g_XAF.NND, 255)
    End Sub

    Private Sub MenuItem_ChipPrgI2C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_ChipPrgI2C.Click
        If Go_ModeSmart() = _OK Then
            ' I2C memory is written from g_HashFile in smart mode.
            HEX_2_FLASH(TypeFlash._I2C, g_HashFile, "")
        End If
    End Sub

    ''' <summary>
    ''' _nnd is the NND written into the new XAF. _new_nnd picks which database record supplies the
    ''' manufacturer, MCU and OBJ fields, and 255 means _nnd's own record. For example, (255, 26)
    ''' copies record 26 but sets NND to 255. It returns 2 if reading the database throws, 1 if no
    ''' record matches, and otherwise the result of ISP_MAKE_XAF.
    ''' </summary>
    Private Function Make_New_XAF(ByVal _nnd As Byte, Optional ByVal _new_nnd As Byte = 255) As Byte
        If _new_nnd = 255 Then _new_nnd = _nnd

        Dim _data As New strucNND
        _data.Name = ""
        Dim _isFind As Boolean = False

        Try
            For Each element As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")

                If element.Elements("NND_Number").Value = CStr(_new_nnd) Then
                    _data.NND = _nnd
                    _data.idManuf = element.Elements("NND_Manufacture").Value
                    _data.idMCU = element.Elements("NND_MCU").Value
                    _data.OBJs = element.Elements("NND_OBJs").Value
                    _data.OBJmodel = element.Elements("NND_OBJmodelID").Value
                    ' The serial is always ten zeros.
                    _data.SerialStr = "0000000000"
                    _isFind = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            PrintMessage("NND DATABASE ERROR", "Red", True)
            Return 2
        End Try

        If Not _isFind Then
            PrintMessage("NND DATABASE NOT FOUND", "Red", True)
            Return 1
        End If
        Return (ISP_MAKE_XAF(NEW_XAF(_data)))
    End Function

    Private Sub MenuItem_Mess_JmpAdr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Mess_JmpAdr.Click
        SMART_JMP_ADR(_AdrChipApp)
    End Sub

    Private Sub MenuItem_Mess_Send_ClearAllCross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Mess_Send_ClearAllCross.Click

    End Sub

    Private Sub MenuItemm_Mess_ErrApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemm_Mess_ErrApp.Click
        ' The page count assumes 128-byte pages between _AdrChipApp and _AdrSmartBoot. "/" divides
        ' as floating point and the result is converted to the parameter type.
        SMART_ERASE_PAGES(TypeFlash._FLASH, _AdrChipApp, (_AdrSmartBoot - _AdrChipApp) / 128)
    End Sub

    ''' <summary>
    ''' Builds an 8-byte time message in BCD: byte 0 is the target, then seconds, minutes, hours,
    ''' day of week, day, month and year minus 2000. For example, 14:05:09 gives &amp;H09, &amp;H05,
    ''' &amp;H14. DayOfWeek runs from 0 for Sunday to 6. The UTC item sends &amp;HFF in place of the
    ''' day of week.
    ''' </summary>
    Private Sub MenuItem_SetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_SetTimeSYS.Click, MenuItem_SetTimeUTC.Click, MenuItem_SetTimeAPP.Click
        Dim mi As MenuItem = sender
        Dim _today As DateTime

        If mi.Tag = "UTC" Then
            _today = Date.UtcNow
        Else
            _today = Date.Now
        End If

        ' A VB bound of 7 gives eight bytes, index 0 to 7.
        Dim _MsgData(7) As Byte

        _MsgData(1) = BYTE_2_BCD(_today.TimeOfDay.Seconds)
        _MsgData(2) = BYTE_2_BCD(_today.TimeOfDay.Minutes)
        _MsgData(3) = BYTE_2_BCD(_today.TimeOfDay.Hours)
        If mi.Tag = "UTC" Then
            _MsgData(4) = &HFF
        Else
            _MsgData(4) = BYTE_2_BCD(_today.Date.DayOfWeek)
        End If
        _MsgData(5) = BYTE_2_BCD(_today.Date.Day)
        _MsgData(6) = BYTE_2_BCD(_today.Date.Month)
        _MsgData(7) = BYTE_2_BCD(_today.Date.Year - 2000)

        ' The APP item targets the current NND and sends the message twice, once with the set_ID
        ' form and once with the g_id_ME form. The other items use &HFF as the target.
        If mi.Tag = "APP" Then
            _MsgData(0) = g_XAF.NND
            hwCAN.SendCanMsg(g_can, set_ID(&H336000, &HFA, &HFF), &H80, 8, _MsgData)
            hwCAN.SendCanMsg(g_can, g_id_ME(&H336000), &H80, 8, _MsgData)
        Else
            _MsgData(0) = &HFF
            ' With Ctrl held, the ID comes from g_id, not g_id_ME.
            If My.Computer.Keyboard.CtrlKeyDown Then
                hwCAN.SendCanMsg(g_can, g_id(&H4000), &H80, 8, _MsgData)

            Else
                hwCAN.SendCanMsg(g_can, g_id_ME(&H4000), &H80, 8, _MsgData)
            End If

        End If
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Dim msg As New frmAbout
        msg.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        msg.Dispose()

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' The chosen file is stored under "Path_DB_xml" in the settings. The settings file is saved
    ''' and the form closes after asking for a restart.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub mnuApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuApplication.Click
        OpenFileDialog1.InitialDirectory = FOLDER_DB
        OpenFileDialog1.Filter = "MDB files (*.xml)|*.xml"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Len(OpenFileDialog1.FileName) > 0 Then

                For Each element As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = element.Element("Name").Value
                    Select Case name
                        Case "Path_DB_xml"
                            element.Element("Value").Value = OpenFileDialog1.FileName
                    End Select
                Next
                xdoc.Save(xdocfilename)
                Dim _info As New AssemblyInfo
                MessageBox.Show("Restart " & _info.Title, _info.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()

            End If

        End If

    End Sub


    Private Sub mnuObjectCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuObjectCloseAll.Click
        ' Sends the close command to every object window.
        SendCommandAllOBJ(lP_comm._Close)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim info1 As FileInfo = New FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' Directory.Name is only the folder's name, so cache_path is a relative path resolved
        ' against the process's current directory.
        Dim cache_path As String = info1.Directory.Name & System.IO.Path.DirectorySeparatorChar & "FileCache"

        If Not System.IO.Directory.Exists(cache_path) Then
            System.IO.Directory.CreateDirectory(cache_path)
        End If

        Using wnd_maps As New MapForm
            ' The map dialog opens only when Initilize returns True.
            If wnd_maps.Initilize(cache_path, 20000) Then
                wnd_maps.ShowDialog(Me)
            End If
        End Using

    End Sub

    <MethodImpl(MethodImplOptions.NoOptimization Or MethodImplOptions.NoInlining)> _
    Private Sub mnuObjectSavePos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuObjectSavePos.Click

        SaveFileDialog1.Filter = "OBJ position files (*.objp)|*.objp"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' An existing file is deleted before writing. Errors, such as the file not
                ' existing, are ignored.
                Kill(SaveFileDialog1.FileName)
            Catch ex As Exception

            End Try
            SavePositionAllOBJ(SaveFileDialog1.FileName)

        End If

    End Sub

    ''' <summary>
    ''' Each line is split by char_def into at least five fields. Field 0 is six hex digits for CAN,
    ''' NND and OBJ, so "011A03" gives 1, 26 and 3. Fields 1 and 2 become the window position. A
    ''' nonzero field 3 or 4 sends message &amp;H420 with &amp;HFB or &amp;HFD to the window's
    ''' control.
    ''' </summary>
    Private Sub mnuObjectLoadPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuObjectLoadPos.Click
        OpenFileDialog1.Filter = "OBJ position files (*.objp)|*.objp"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Len(OpenFileDialog1.FileName) > 0 Then

                Try
                    Using strm As New System.IO.StreamReader(OpenFileDialog1.FileName)
                        Dim line As String

                        Do
                            line = strm.ReadLine()
                            Dim _arr_str() As String = Split(line, char_def)

                            ' Reading stops at the first line with fewer than five fields or a key
                            ' that is not six characters long. At end of file, Split of Nothing
                            ' gives a single empty field, which ends the loop here.
                            If UBound(_arr_str) < 4 Then Exit Do

                            If Len(_arr_str(0)) <> 6 Then Exit Do
                            Dim can As Byte = "&H" & Mid(_arr_str(0), 1, 2)
                            Dim nnd As Byte = "&H" & Mid(_arr_str(0), 3, 2)
                            Dim obj As Byte = "&H" & Mid(_arr_str(0), 5, 2)

                            Dim objX As frmOBJ

                            ' Any exception ends loading silently, and windows already opened stay
                            ' open.
                            objX = New frmOBJ(can, nnd, obj, True, False)
                            objX.Show()

                            objX.Mark = ControlOBJ.Mark

                            evCAN.CauseEvent_NewPosition(_arr_str(0), _arr_str(1), _arr_str(2))

                            If CInt(_arr_str(3)) <> 0 Then
                                SendMessage(objX.ControlOBJ.Handle, &H420, IntPtr.Zero, &HFB)
                            End If
                            If _arr_str(4) <> 0 Then
                                SendMessage(objX.ControlOBJ.Handle, &H420, IntPtr.Zero, &HFD)
                            End If

                        Loop Until line Is Nothing
                        strm.Close()
                    End Using
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

#End Region

#Region "CLASS_"

    '****************************************
    ' *********** Form1_Load *****************
    '****************************************
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With SynchronizingObject set to the form, the System.Timers timers raise Elapsed on the
        ' UI thread.
        Timer_MouseWatch.SynchronizingObject = Me
        Timer_AutoHide.SynchronizingObject = Me

        D_state = 0
        S_state = 0
        For Each element As XElement In xdoc.Element("Table").Elements("Element")
            Dim _name As String = element.Element("Name").Value
            Select Case _name
                Case "AutoHideValueDelay"
                    ' Only values 0 to 3 are taken, and any other value leaves the state at 0.
                    ' Text that is not numeric makes CDbl throw.
                    Select Case CDbl(element.Element("Value").Value)
                        Case 0, 1, 2, 3
                            D_state = element.Element("Value").Value
                    End Select
                Case "AutoHideValueSpeed"
                    Select Case CDbl(element.Element("Value").Value)
                        Case 0, 1, 2, 3
                            S_state = element.Element("Value").Value
                    End Select
            End Select
        Next
        ' The settings file is saved even though this loop only reads it.
        xdoc.Save(xdocfilename)

        ' Each delay level sets both the constant and the variable delay and checks the matching
        ' menu item.
        Select Case D_state
            Case 0
                TOD_VARIABLE = TimeOfDelay.Fastest
                TOD_CONST = TimeOfDelay.Fastest
                MenuItem_DelayFastest.Checked = True
            Case 1
                TOD_CONST = TimeOfDelay.Fast
                TOD_VARIABLE = TimeOfDelay.Fast
                MenuItem_DelayFast.Checked = True
            Case 2
                TOD_CONST = TimeOfDelay.Normal
                TOD_VARIABLE = TimeOfDelay.Normal
                MenuItem_DelayNormal.Checked = True
            Case 3
                TOD_CONST = TimeOfDelay.Slow
                TOD_VARIABLE = TimeOfDelay.Slow
                MenuItem_DelaySlow.Checked = True
        End Select

        Select Case S_state
            Case 0
                SpeedOfHD = SpeedOfHiding.FASTEST
                MenuItem_SpeedFastest.Checked = True
            Case 1
                SpeedOfHD = SpeedOfHiding.FAST
                MenuItem_SpeedFast.Checked = True
            Case 2
                SpeedOfHD = SpeedOfHiding.NORMAL
                MenuItem_SpeedNormal.Checked = True
            Case 3
                SpeedOfHD = SpeedOfHiding.SLOW
                MenuItem_SpeedSlow.Checked = True
        End Select

        ' The menu is initialized before auto-hide is applied from the "AutoHide" setting.
        MainMenu_Initialize()
        For Each element As XElement In xdoc.Element("Table").Elements("Element")
            Dim name As String = element.Element("Name").Value
            Select Case name
                Case "AutoHide"
                    AutoHide_OnOff(element.Element("Value").Value)
            End Select
        Next

        ' The mouse-watch timer starts only after the delay and speed settings are in place.
        Timer_MouseWatch.Start()

        CheckForUpdates()
        CheckNinaFont()
    End Sub

#End Region

End Class
