' Handles the boot panel of the form: hardware revision and remark boxes that write back into the
' XML database document, masked boxes for a model number and two dates, a context menu that sends
' those values to a node, and the boot/init button. A field value moves in steps. A double-click
' unlocks or fills a box, Validating checks its length, stores the text in Tag and locks the box,
' and MouseDown copies the Tag into the menu item's Tag with a short prefix. The menu Click then
' packs that value into 16 bytes for BOOT_NND_WriteTarget. The Tag of each box, menu_mkey (set on
' mouse-down before Click) and btnBootEventKey (set by PreviewKeyDown, read on the button click)
' carry state between handlers.
Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only after the box has been unlocked elsewhere. It finds the first NND row whose
    ''' NND_Number equals nndfilter, then every HW row whose ID_HW equals that row's NND_HW, writes
    ''' the box text into HW_Rev and saves the whole database file for each match. Lookup errors are
    ''' ignored; save errors are shown.
    ''' </summary>
    Private Sub mtbBootRevHW_LostFocus(sender As Object, e As EventArgs) Handles mtbBootRevHW.LostFocus
        Dim ID_HW                     As String

        If Not mtbBootRevHW.ReadOnly Then

            With mtbBootRevHW

                ' Locking the box first means any later LostFocus, including one raised while the
                ' error box is shown, finds it read-only and skips the write until it is unlocked
                ' again.
                .ReadOnly = True : .BackColor = System.Drawing.Color.FromName("Control")

                Try
                    For Each nndRow As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")

                        ' The Value of an Elements(...) sequence is the first matching child's
                        ' value, so a row without NND_Number is never matched.
                        If nndRow.Elements("NND_Number").Value = CStr(nndfilter) Then
                            Try
                                ID_HW = nndRow.Elements("NND_HW").Value

                                For Each hwRow As XElement In xdocDB.Element("Table").Element("HW").Elements("Element")
                                    If nndRow.Elements("NND_HW").Value = hwRow.Elements("ID_HW").Value Then
                                        Try
                                            hwRow.Elements("HW_Rev").Value = mtbBootRevHW.Text : xdocDB.Save(xdocDBfilename)
                                        Catch ex As Exception : System.Windows.Forms.MessageBox.Show("The database could not be saved: " & ex.Message) : End Try
                                    End If
                                Next
                            Catch ex As Exception : End Try

                            ' Only the first NND row that matches nndfilter is used.
                            Exit For
                        End If

                    Next
                Catch ex As Exception : End Try

            End With

        End If
    End Sub

    ''' <summary>
    ''' Shared double-click handler for the model number box and both date boxes. It is also called
    ''' from code with e = Nothing to force today's date into a date box.
    ''' </summary>
    Private Sub mtbBootALL_DoubleClick(sender As Object, e As EventArgs) Handles mtbBootMN.DoubleClick,
            mtbBootDate01.DoubleClick, mtbBootDate02.DoubleClick

        ' Negated, this reads: continue when the node name starts with "BOOT" or the register
        ' button is visible; otherwise the double-click is ignored.
        If Not (Mid$(arrCAN(mCAN).arrNND(mNND).Name, 1, 4) <> "BOOT" And Not btnRegister.Visible) Then

            With CType(sender, MaskedTextBox)

                ' A box drawn in ControlText is currently being edited, so a double-click only
                ' drops the menu. Both statements after Then belong to the If.
                If .ForeColor = System.Drawing.Color.FromName("ControlText") Then .ContextMenuStrip = Nothing : Exit Sub

                ' The menu stays detached until MouseDown finds the box read-only with a Tag.
                .ContextMenuStrip = Nothing

                If InStr(.Name, "BootDate") Then

                    Dim temp As String

                    ' Builds today's date as two-digit day, month and year-minus-2000 joined by
                    ' dots, giving the eight characters that date validation and the "01=" menu
                    ' branch expect.
                    temp = Now.Day.ToString("d2") & "." & Now.Month.ToString("d2") & "." & (Now.Year - 2000).ToString("d2")

                    ' For a real double-click this toggles the box. If Tag is empty it fills
                    ' today's date and locks; otherwise it clears Tag and unlocks for manual
                    ' typing. Called from code (e = Nothing), it always fills and locks.
                    If Not e Is Nothing Then

                        If .Tag Is Nothing Then
                            .ReadOnly = True : .ForeColor = System.Drawing.Color.FromName("GrayText") : .BackColor = System.Drawing.Color.FromName("Control")
                            .Text = temp
                            .Tag = temp
                            ' The box is now read-only with a Tag, so MouseDown attaches the
                            ' context menu right away.
                            Call mtbBootALL_MouseDown(sender, e)
                        Else
                            .Tag = Nothing : .ReadOnly = False : .ForeColor = System.Drawing.Color.FromName("ControlText") : .BackColor = System.Drawing.Color.FromName("Window")
                        End If
                    Else
                        .ReadOnly = True : .ForeColor = System.Drawing.Color.FromName("GrayText") : .BackColor = System.Drawing.Color.FromName("Control")
                        .Text = temp
                        .Tag = temp
                        Call mtbBootALL_MouseDown(sender, e)
                    End If

                ElseIf InStr(.Name, "BootMN") Then
                    Dim temp As String

                    ' The model number box is always unlocked for editing, and its Tag is cleared
                    ' until Validating accepts a new value.
                    .Tag = Nothing : .ReadOnly = False : .ForeColor = System.Drawing.Color.FromName("ControlText") : .BackColor = System.Drawing.Color.FromName("Window")
                    temp = ""
                    ' Reads the saved M/N value from the settings document; if several elements
                    ' are named "M/N", the last one wins.
                    Try
                        For Each xml1 As XElement In xdoc.Element("Table").Elements("Element")
                            Select Case xml1.Element("Name").Value
                                Case "M/N"
                                    temp = xml1.Element("Value").Value
                                Case Else
                            End Select
                        Next
                    Catch ex As Exception
                        ' If reading failed, a second pass tries to reset every M/N value and save
                        ' the settings file. Any failure there is ignored, and temp stays empty.
                        Try
                            For Each xml1 As XElement In xdoc.Element("Table").Elements("Element")
                                Select Case xml1.Element("Name").Value
                                    Case "M/N"
                                        xml1.Element("Value").Value = Nothing
                                    Case Else
                                End Select
                            Next
                            xdoc.Save(xdocfilename)
                        Catch exx As Exception : End Try

                    End Try

                    ' The saved value is the 16-character form written by the menu click.
                    ' Characters from index 8 are parsed as a number and re-padded to eight
                    ' digits. For example, "ABCD123400000042" becomes "ABCD1234" plus "00000042",
                    ' shown as "ABCD-1234-0000-0042".
                    If temp <> "" Then
                        Dim nsn     As Long
                        nsn = CLng(temp.Remove(0, 8))
                        temp = temp.Remove(8, 8) & Strings.Right("0000000000000000" & nsn.ToString, 8)
                        .Text = Mid$(temp, 1, 4) & "-" & Mid$(temp, 5, 4) & "-" & Mid$(temp, 9, 4) & "-" & Mid$(temp, 13, 4)
                    End If
                End If

            End With

        End If

    End Sub

    Private Sub mtbBootALL_LostFocus(sender As Object, e As EventArgs) Handles mtbBootMN.LostFocus, mtbBootDate01.LostFocus, mtbBootDate02.LostFocus
    End Sub

    ''' <summary>
    ''' Also called directly after a date is filled. The menu is offered only for a locked box that
    ''' holds an accepted value in Tag.
    ''' </summary>
    Private Sub mtbBootALL_MouseDown(sender As Object, e As EventArgs) Handles mtbBootMN.MouseDown,
            mtbBootDate01.MouseDown, mtbBootDate02.MouseDown

        With CType(sender, MaskedTextBox)

            If Not .ReadOnly Then .ContextMenuStrip = Nothing : Exit Sub
            If .Tag Is Nothing Then .ContextMenuStrip = Nothing : Exit Sub

            ' Prefixes the value with the last two characters of the box name, so mtbBootMN gives
            ' "MN=…" and mtbBootDate01 gives "01=…". The menu Click dispatches on this prefix.
            tsmiMemu.Tag = Strings.Right(.Name, 2) & "=" & .Tag

            .ContextMenuStrip = cmsMenu

            ' With the register button visible, the first menu item shows the shortcut label, F4
            ' for the model number and F5 for the dates.
            If btnRegister.Visible Then
                If .Name = "mtbBootMN" Then
                    .ContextMenuStrip.Items(0).Text = "Update [F4]"
                Else
                    .ContextMenuStrip.Items(0).Text = "Update [F5]"
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Locked boxes (Control background) are left alone. The text must be 19 characters with no
    ''' spaces, i.e. four groups of four separated by dashes as built on double-click. Invalid text
    ''' clears Tag and leaves the box editable; Cancel is never set, so focus still moves on.
    ''' </summary>
    Private Sub mtbBootMN_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mtbBootMN.Validating
        With CType(sender, MaskedTextBox)
            If .BackColor = System.Drawing.Color.FromName("Control") Then Exit Sub
            .ForeColor = System.Drawing.Color.FromName("GrayText")
            If .TextLength <> 19 OrElse InStr(.Text, " ") > 0 Then
                .Tag = Nothing
                Exit Sub
            End If

            .Tag = .Text
            .ReadOnly = True : .BackColor = System.Drawing.Color.FromName("Control")
        End With
    End Sub

    ''' <summary>
    ''' Same scheme for both date boxes: exactly eight characters, as in "dd.mm.yy", are stored in
    ''' Tag and the box is locked; anything else clears Tag.
    ''' </summary>
    Private Sub mtbBootDate_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mtbBootDate01.Validating,
            mtbBootDate02.Validating
        With CType(sender, MaskedTextBox)
            If .BackColor = System.Drawing.Color.FromName("Control") Then Exit Sub
            .ForeColor = System.Drawing.Color.FromName("GrayText")
            If .TextLength <> 8 Then
                .Tag = Nothing
                Exit Sub
            End If

            .Tag = .Text
            .ReadOnly = True : .BackColor = System.Drawing.Color.FromName("Control")
        End With
    End Sub

    ''' <summary>
    ''' Records whether the menu item was pressed with the left button. Click uses this flag to
    ''' decide whether to persist the model number. The flag keeps its last value if Click happens
    ''' without a mouse press.
    ''' </summary>
    Private Sub tsmiMemu_MouseDown(sender As Object, e As MouseEventArgs) Handles tsmiMemu.MouseDown

        Select Case e.Button
            Case MouseButtons.Left
                menu_mkey = True
            Case Else
                menu_mkey = False
        End Select

    End Sub

    ''' <summary>
    ''' Turns the menu item's Tag (set in MouseDown) into a 16-byte buffer and a target kind, then
    ''' sends it with BOOT_NND_WriteTarget. An unknown prefix sends nothing.
    ''' </summary>
    Private Sub tsmiMemu_Click(sender As Object, e As EventArgs) Handles tsmiMemu.Click

        Dim value           As String
        Dim item            As String
        Dim method          As modBoot.enumBootTarget

        ' Drops the three-character prefix such as "MN=", keeping everything from the fourth
        ' character on.
        value = Mid$(sender.tag, 4, sender.tag.toString.length - 3)

        Dim temp            As Byte()
        ' The upper bound 15 gives 16 bytes, indexes 0 to 15.
        temp = New Byte((15)) {}
        item = Strings.Left(sender.tag, 3)
        Select Case item
            Case "MN="
                method = modBoot.enumBootTarget._BootMID
                ' Removes the dashes at positions 5, 10 and 15 of "XXXX-XXXX-XXXX-XXXX", leaving
                ' the 16 characters that fill the buffer one per byte.
                value = Mid(value, 1, 4) & Mid(value, 6, 4) & Mid(value, 11, 4) & Mid(value, 16, 4)
                For i As Integer = 0 To 15
                    temp(i) = AscW(value.Chars(i))
                Next

                ' Only a left-click stores the dash-free value in the settings file, which the
                ' model number double-click later reads back.
                If menu_mkey = True Then
                    For Each xml1 As XElement In xdoc.Element("Table").Elements("Element")
                        Select Case xml1.Element("Name").Value
                            Case "M/N"
                                xml1.Element("Value").Value = value
                            Case Else
                        End Select
                    Next
                    xdoc.Save(xdocfilename)
                End If

            ' The first date fills bytes 0–7 with its characters and sets bytes 8–15 to &HFF; the
            ' second date uses the opposite halves. A first date not exactly eight characters long
            ' sends nothing.
            Case "01="
                If value.Length = 8 Then
                    method = modBoot.enumBootTarget._BootDate
                    Dim i = 0
                    While i <= 7
                        temp(i) = AscW(value.Chars(i))
                        i += 1
                    End While
                    Dim j = 8
                    While j <= 15
                        temp(j) = &HFF
                        j += 1
                    End While
                Else
                    Exit Sub
                End If

            Case "02="
                method = modBoot.enumBootTarget._BootDate
                Dim j = 0
                While j <= 7
                    temp(j) = &HFF
                    j += 1
                End While
                For i As Integer = 0 To 7
                    temp((i + 8)) = AscW(value.Chars(i))
                Next
            Case Else
                Exit Sub
        End Select

        ' The buffer goes to the node selected by mCAN and mNND.
        BOOT_NND_WriteTarget(mCAN, mNND, temp, method)
    End Sub

    ''' <summary>
    ''' Unlocks the remark for editing; its LostFocus handler writes it back and locks it again.
    ''' </summary>
    Private Sub tbBootRemark_DoubleClick(sender As Object, e As EventArgs) Handles tbBootRemark.DoubleClick
        With tbBootRemark
            .ReadOnly = False : .BackColor = System.Drawing.Color.FromName("Window")
        End With
    End Sub

    ''' <summary>
    ''' Same lookup and save as the hardware revision handler, but writes HW_Remark.
    ''' </summary>
    Private Sub tbBootRemark_LostFocus(sender As Object, e As EventArgs) Handles tbBootRemark.LostFocus
        Dim ID_HW           As String

        If Not tbBootRemark.ReadOnly Then

            With tbBootRemark

                .ReadOnly = True : .BackColor = System.Drawing.Color.FromName("Control")

                Try
                    For Each nndRow As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")

                        If nndRow.Elements("NND_Number").Value = CStr(nndfilter) Then
                            Try
                                ID_HW = nndRow.Elements("NND_HW").Value

                                For Each hwRow As XElement In xdocDB.Element("Table").Element("HW").Elements("Element")
                                    If nndRow.Elements("NND_HW").Value = hwRow.Elements("ID_HW").Value Then
                                        Try
                                            hwRow.Elements("HW_Remark").Value = tbBootRemark.Text : xdocDB.Save(xdocDBfilename)
                                        Catch ex As Exception : System.Windows.Forms.MessageBox.Show("The database could not be saved: " & ex.Message) : End Try
                                    End If
                                Next
                            Catch ex As Exception : End Try

                            Exit For
                        End If

                    Next
                Catch ex As Exception : End Try

            End With

        End If
    End Sub

    ''' <summary>
    ''' Runs on every text change and cuts the box back to the length of the remark stored in the
    ''' database. For example, with a 10-character stored remark and 12 characters typed, characters
    ''' 11–12 are selected and replaced by "". The nested TextChanged then sees equal lengths and
    ''' stops. The stored remark changes only on LostFocus, so while editing the limit stays the
    ''' saved length.
    ''' </summary>
    Private Sub tbBootRemark_TextChanged(sender As Object, e As EventArgs) Handles tbBootRemark.TextChanged
        Dim ID_HW           As String

        Try
            For Each nndRow As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")

                If nndRow.Elements("NND_Number").Value = CStr(nndfilter) Then
                    Try
                        ID_HW = nndRow.Elements("NND_HW").Value

                        For Each hwRow As XElement In xdocDB.Element("Table").Element("HW").Elements("Element")
                            If nndRow.Elements("NND_HW").Value = hwRow.Elements("ID_HW").Value Then
                                If tbBootRemark.TextLength > hwRow.Elements("HW_Remark").Value.Length Then
                                    tbBootRemark.SelectionStart = hwRow.Elements("HW_Remark").Value.Length
                                    tbBootRemark.SelectionLength = tbBootRemark.TextLength - tbBootRemark.SelectionStart
                                    tbBootRemark.SelectedText = ""
                                End If
                            End If
                        Next
                    Catch ex As Exception : End Try

                    Exit For
                End If

            Next
        Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Key code 17 is Keys.ControlKey, which the button click checks to allow a CRIS change.
    ''' </summary>
    Private Sub btnBootEvent_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles btnBootEvent.PreviewKeyDown
        btnBootEventKey = e.KeyCode
    End Sub

    ''' <summary>
    ''' When the button text contains "INIT", this registers or initialises the node. Otherwise, if
    ''' Check_loading_file accepts the hex path, it flashes the application with the updater for the
    ''' MCU family.
    ''' </summary>
    Private Sub btnBootEvent_Click(sender As Object, e As EventArgs) Handles btnBootEvent.Click
        ' Static, so the eight-byte send buffer (indexes 0–7) is kept between clicks.
        Static buf(7) As Byte
        If btnBootEvent.Text.Contains("INIT") Then

            If newNND <> modCAN._WARNING Then

                If mNND = 255 Then  ' not registered yet - register it
                    ' If the controller date check fails and no registration is running, this sets
                    ' the registration state ("INIT", "NeedDate1"), resets the tick counter and
                    ' restarts the timer (Stop then Start resets its interval), then returns.
                    If Not Check_controller_date() AndAlso Not TimerRegistration.Enabled Then
                        InitAction = "INIT"
                        RegistrationState = "NeedDate1"
                        tickRegistratioCounter = 0
                        TimerRegistration.Enabled = True
                        TimerRegistration.Stop()
                        TimerRegistration.Start()
                        Exit Sub
                    Else
                        Date01updated = False
                    End If
                End If

                ' For a virtual node, both a CRIS and an NND must be chosen; a missing one raises
                ' its message and nothing is sent.
                If virtualNND Then
                    Dim tempText As String
                    tempText = ComboBox_CRIS.Text

                    If IsNothing(tempText) OrElse tempText = "" Then
                        modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, modBoot.BOOT_MESSAGE_NO_SELECT_CRIS)
                        Return
                    End If

                    tempText = ComboBox_NND.Text
                    If IsNothing(tempText) OrElse tempText = "" Then
                        modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, modBoot.BOOT_MESSAGE_NO_SELECT_NND)
                        Return
                    End If
                    Dim chosenCris As Byte
                    ' The first two characters of the CRIS selection are read as hex, so "04 …"
                    ' gives 4.
                    chosenCris = CByte("&H" & Strings.Left(ComboBox_CRIS.Text, 2))
                    If chosenCris <> Me.mCRIS Then
                        ' A CRIS different from mCRIS is accepted only if Ctrl was the last key
                        ' seen on the button; the key is then cleared so the next click asks
                        ' again.
                        If btnBootEventKey = 17 Then
                            btnBootEventKey = 0
                        Else
                            modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, modBoot.BOOT_MESSAGE_CHANGE_CRIS)
                            Exit Sub
                        End If
                    End If
                    Dim chosenNnd As Byte

                    chosenNnd = CByte("&H" & ComboBox_NND.Text)

                    ' A chosen slot without a serial string counts as free; a slot with one raises
                    ' the conflict message. The current node must have a serial that is neither
                    ' Nothing nor "00000000".
                    If IsNothing(arrCAN(mCAN).arrNND(chosenNnd).SerialStr) Then
                        tempText = arrCAN(Me.mCAN).arrNND(Me.mNND).SerialStr
                        If IsNothing(tempText) OrElse tempText = "00000000" Then
                            modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, modBoot.BOOT_MESSAGE_NO_SET_SERIAL)
                            Exit Sub
                        End If

                        ' Buffer layout: current NND, the constant 66, chosen NND, chosen CRIS,
                        ' then the four hex byte pairs of the serial, e.g. "1A2B3C4D" gives 1A 2B
                        ' 3C 4D.
                        buf(0) = Me.mNND : buf(1) = 66 : buf(2) = chosenNnd : buf(3) = chosenCris : buf(4) = CByte("&H" & Mid(tempText, 1, 2))
                        buf(5) = CByte("&H" & Mid(tempText, 3, 2)) : buf(6) = CByte("&H" & Mid(tempText, 5, 2)) : buf(7) = CByte("&H" & Mid(tempText, 7, 2))

                        Dim canID As Integer
                        canID = modCAN.set_ID(&H3FE000, modCAN._ME, 255)
                        hwCAN.SendCanMsg(Me.bootINFO.CAN, canID, 128, 8, buf)
                        ' The button stays disabled after sending, and the init log is written
                        ' only when the register button is hidden.
                        btnBootEvent.Enabled = False
                        tempText = modBoot.BOOT_MESSAGE_CHANGE_NND_OK & chosenNnd.ToString("X2")
                        If Not btnRegister.Visible Then
                            writeInitLog()
                        End If
                        modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, tempText)
                        Exit Sub
                    Else
                        modBoot.Raise_evBoot_Message(Me.mCAN, Me.mNND, modBoot.BOOT_MESSAGE_CONFLICT_NND)
                        Exit Sub
                    End If
                Else
                    ' Counts the HW rows linked to the current NND row, i.e. to the first row
                    ' matching nndfilter.
                    Dim hwRowCount As Integer
                    hwRowCount = 0
                    For Each nndRow As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                        If nndRow.Elements("NND_Number").Value = CStr(nndfilter) Then

                            For Each hwRow As XElement In xdocDB.Element("Table").Element("HW").Elements("Element")
                                If nndRow.Elements("NND_HW").Value = hwRow.Elements("ID_HW").Value Then
                                    hwRowCount += 1
                                End If
                            Next
                            Exit For
                        End If
                    Next

                    Dim pripravenost As String
                    pripravenost = arrCAN(Me.mCAN).arrNND(Me.mNND).SerialStr
                    ' Proceeds when CRIS is 4, or when hardware rows exist and the serial is
                    ' "FFFFFFFF"; otherwise it only disables the button.
                    If (hwRowCount = 0 Or pripravenost <> "FFFFFFFF") And mCRIS <> 4 Then
                        btnBootEvent.Enabled = False
                    Else
                        ' A target slot that is still booting is refused with a status message,
                        ' and the button stays enabled.
                        If arrCAN(Me.mCAN).arrNND(newNND).isBooting = True Then
                            ToolStripStatusLabel_NND.Text = "NND #" & Hex(newNND) & " is busy now"
                            Exit Sub
                        End If
                        CType(sender, Button).Enabled = False

                        ' Copies manufacturer and MCU ids from the NND row and the PCB fields from
                        ' the linked HW row into the target slot. If several HW rows match, the
                        ' last one wins. CByte requires numeric text in 0–255.
                        For Each nndRow As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                            If nndRow.Elements("NND_Number").Value = CStr(nndfilter) Then

                                For Each hwRow As XElement In xdocDB.Element("Table").Element("HW").Elements("Element")
                                    If nndRow.Elements("NND_HW").Value = hwRow.Elements("ID_HW").Value Then
                                        arrCAN(Me.mCAN).arrNND(newNND).idManuf = CByte(nndRow.Elements("NND_Manufacture").Value)
                                        arrCAN(Me.mCAN).arrNND(newNND).idMCU = CByte(nndRow.Elements("NND_MCU").Value)
                                        arrCAN(Me.mCAN).arrNND(newNND).PCB_Type = hwRow.Elements("HW_Type").Value
                                        arrCAN(Me.mCAN).arrNND(newNND).PCB_Code = hwRow.Elements("HW_Code").Value
                                        arrCAN(Me.mCAN).arrNND(newNND).PCB_Rev = hwRow.Elements("HW_Rev").Value
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        ' Starts the init from the current slot to newNND with the CRIS found for
                        ' it.
                        Call BOOT_NND_Init(mCAN, mNND, newNND, find_CRIS(newNND))

                        Exit Sub
                    End If
                End If
            End If
        ElseIf Check_loading_file(mNND, bootINFO.APP.pathHex) Then
            ' ARM families use the ARM updater and "F040" the C51 updater, both by direct flash;
            ' any other MCU value does nothing.
            Select Case bootINFO.MCU
                Case "ARM7", "C_M3", "C_M4", "C_M7"
                    Call BOOT_ARM_UpdateAPP(bootINFO, modBoot.enumBootMethod._DirectFlash)
                    Exit Sub
                Case "F040"
                    Call BOOT_C51_UpdateAPP(bootINFO, modBoot.enumBootMethod._DirectFlash)
            End Select
        End If
    End Sub

End Class
