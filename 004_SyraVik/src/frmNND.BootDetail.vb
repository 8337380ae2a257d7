' Shows and edits the boot details of the node chosen by mCAN and mNND, taking live values from
' arrCAN and stored values from the XML database xdocDB. Each node row under Table/NND links to a
' hardware row under Table/HW where NND_HW equals ID_HW, and every method repeats that join.
' View_BOOT_Detail sets nndfilter and the boot paths, and the combo box and double-click handlers
' then use nndfilter to write changes back through the join and save the file. Changing the mark
' in cbBootHW rewrites the link and calls View_BOOT_Detail again to redraw the panel.
Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

#Region "boot"

    ''' <summary>
    ''' Fills the boot panel for the current node. _nnd is the node number to look up, or _WARNING
    ''' when there is none; in that case nndfilter keeps the value set by an earlier call, and the
    ''' later lookups use that. The order is: database match, controller data or database fallback,
    ''' virtual or real node, then user rights.
    ''' </summary>
    Private Sub View_BOOT_Detail(ByVal _nnd As Byte)
        If mNND = &HFF Then btnBootEvent.Text = "INIT [F6]"
        'Boot info
        btnRegister.Enabled = True
        btnBootEvent.Enabled = False
        mtbBootAppInfo.Text = arrCAN(mCAN).arrNND(mNND).AppInfo
        ' update combobox BootHW
        If _nnd <> _WARNING Then
            ' nndfilter is the key the other handlers here use to find the NND row, so it must be
            ' set before they run.
            nndfilter = _nnd
            Dim j As Integer = 0
            ' Only the first NND row with this number is used (Exit For below). Its NND_HW is
            ' tested against every HW row, so duplicate ID_HW values would each overwrite the
            ' fields and each raise j.
            For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                If el.Elements("NND_Number").Value = CStr(_nnd) Then
                    '
                    ' Combobox BootHW
                    '
                    For Each e In xdocDB.Element("Table").Element("HW").Elements("Element")
                        If el.Elements("NND_HW").Value = e.Elements("ID_HW").Value Then
                            ' select NND like in DataBase both of ini file or database
                            j += 1
                            newNND = _nnd
                            cbBootHW.Enabled = True

                            cbBootHW.Text = e.Elements("HW_Mark").Value
                            ' The element text is converted implicitly to Boolean, so HW_Developer
                            ' must hold convertible text such as True or False.
                            chbBootDeveloper.Checked = e.Elements("HW_Developer").Value
                            tbBootRemark.Text = e.Elements("HW_Remark").Value & "" ' this is operation NULL value to String
                            btnBootEvent.Visible = True
                            btnBootEvent.Enabled = True
                        End If
                    Next
                    Exit For
                End If
            Next
            ' j stays 0 both when no NND row has this number and when its NND_HW names no HW row;
            ' either way the node counts as unknown and newNND becomes _WARNING.
            If j = 0 Then
                newNND = _WARNING
                cbBootHW.Enabled = False
                cbBootHW.Text = ""
                mtbBootType.Text = ""
                mtbBootCode.Text = ""
                mtbBootRevHW.Text = ""
                tbBootRemark.Text = ""
                btnBootEvent.Enabled = False
                btnBootEvent.Visible = False
            End If
        Else : cbBootHW_Init()
            cbBootHW.Enabled = False
            chbBootDeveloper.Visible = False
            btnGoBootAPP.Enabled = False
        End If


        ' Later steps call Mid and Name.Length, and .Length on Nothing throws, so a missing name
        ' becomes "-", which is shorter than 4 characters and never reads as BOOT.
        If arrCAN(mCAN).arrNND(mNND).Name = Nothing Then arrCAN(mCAN).arrNND(mNND).Name = "-" ' idBOOT 

        'empty data from main controller
        If arrCAN(mCAN).arrNND(mNND).SerialStr = "FFFFFFFF" _
            OrElse arrCAN(mCAN).arrNND(mNND).SerialStr = "00000000" Then
            mtbBootType.Text = ""
            mtbBootCode.Text = ""
            mtbBootRevHW.Text = ""
            For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                    ' find nnd type, find code
                    For Each e In xdocDB.Element("Table").Element("HW").Elements("Element")
                        If el.Elements("NND_HW").Value = e.Elements("ID_HW").Value Then
                            ' from mem
                            mtbBootType.Text = e.Elements("HW_Type").Value & ""
                            mtbBootCode.Text = e.Elements("HW_Code").Value & ""
                            mtbBootRevHW.Text = e.Elements("HW_Rev").Value & ""
                        End If
                    Next
                    Exit For
                End If
            Next
            'ilustracia hodnot
            mtbBootType.ForeColor = Drawing.Color.FromName("GrayText")
            mtbBootCode.ForeColor = Drawing.Color.FromName("GrayText")
            mtbBootRevHW.ForeColor = Drawing.Color.FromName("GrayText")
        End If 'serial


        If virtualNND Then 'virtualNND
            ' When _nnd is _WARNING the Else branch above has already filled the list.
            If _nnd <> _WARNING Then cbBootHW_Init()
            chbBootDeveloper.Enabled = False
            btnGoBootAPP.Enabled = False
            Dim j As Integer = 0
            ' Here only the developer flag and remark come from the database; j = 0 again means
            ' the node row or its hardware row is missing.
            For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                    ' find nnd type, find code
                    For Each e In xdocDB.Element("Table").Element("HW").Elements("Element")
                        If el.Elements("NND_HW").Value = e.Elements("ID_HW").Value Then
                            GroupBox_Boot.Enabled = True
                            ' from mem
                            chbBootDeveloper.Checked = e.Elements("HW_Developer").Value
                            tbBootRemark.Text = e.Elements("HW_Remark").Value & ""
                            j += 1
                        End If
                    Next
                    Exit For
                End If
            Next
            If j = 0 Then
                cbBootHW.Text = ""
                cbBootHW.Enabled = False
                tbBootRemark.Text = ""
                btnBootEvent.Enabled = False
            End If
            ' WindowText replaces the gray set above, so virtual nodes show these boxes in normal
            ' color.
            mtbBootType.ForeColor = Drawing.Color.FromName("WindowText")
            mtbBootCode.ForeColor = Drawing.Color.FromName("WindowText")
            mtbBootRevHW.ForeColor = Drawing.Color.FromName("WindowText")


            cmBoot.MenuItems.Clear()
            cmBoot.MenuItems.Add("APP save as file ...", AddressOf cmsAPP_SaveAsFile)
            cmBoot.MenuItems.Add("BOOT save as file ...", AddressOf cmsAPP_SaveAsFile)

            ' This lookup compares NND_Number with mNND rather than nndfilter, using implicit
            ' conversion of the number for the string comparison.
            For Each e In xdocDB.Element("Table").Element("NND").Elements("Element")
                If e.Elements("NND_Number").Value = mNND Then
                    bootPathBOOT = e.Elements("NND_PathBOOT").Value & ""
                    bootPathAPP = e.Elements("NND_PathAPP").Value & ""
                    bootPathHASH = e.Elements("NND_PathHASH").Value & ""
                    bootFLASHUtil = e.Elements("NND_FLASHUtil").Value & ""
                    Exit For
                End If
            Next
            ' After this, a node still named BOOT is taken out of boot when its AppInfo has text
            ' not starting with "-". Appending "-" makes an empty AppInfo read as "-": "" gives no
            ' call, while "V1" gives "V" and calls getoutofBoot.
            ComboBox_CRIS.Enabled = True


            ' out of boot, chage BOOT to APP
            If Mid(arrCAN(mCAN).arrNND(mNND).Name, 1, 4) = "BOOT" And _
            Mid(arrCAN(mCAN).arrNND(mNND).AppInfo & "-", 1, 1) <> "-" Then getoutofBoot()

        Else 'no virtual NND
            ' btn Boot Event

            chbBootDeveloper.Visible = False

            ' An empty BootInfo means no boot data came from the controller, and the Else below
            ' clears the panel; otherwise the version box takes its first 4 characters.
            If arrCAN(mCAN).arrNND(mNND).BootInfo <> "" Then
                MaskedTextBox_BootVer.Text = Mid(arrCAN(mCAN).arrNND(mNND).BootInfo, 1, 4)

                ' Init mode applies when the node slot is _WARNING or its serial is all F. Only
                ' slot &HFF gets the F6 hint.
                If mNND = _WARNING Or arrCAN(mCAN).arrNND(mNND).SerialStr = "FFFFFFFF" Then
                    If mNND = &HFF Then btnBootEvent.Text = "INIT [F6]" Else btnBootEvent.Text = "INIT"
                    ' init BOOT
                    If Mid(arrCAN(mCAN).arrNND(mNND).Name, 1, 4) = "BOOT" Then
                        btnBootEvent.Enabled = True
                        'boot info
                        If Mid(arrCAN(mCAN).arrNND(mNND).AppInfo & "-", 1, 1) = "-" Then
                            btnGoBootAPP.Text = "Restart"
                        Else
                            btnGoBootAPP.Text = "Go APP"
                        End If

                        btnGoBootAPP.Visible = True
                        btnGoBootAPP.Enabled = True
                    Else
                        btnBootEvent.Enabled = False
                        ' A BootInfo starting with "-" hides the button; any other text offers Go
                        ' BOOT.
                        If Mid(arrCAN(mCAN).arrNND(mNND).BootInfo & "-", 1, 1) = "-" Then
                            btnGoBootAPP.Visible = False
                        Else
                            btnGoBootAPP.Text = "Go BOOT"
                            btnGoBootAPP.Visible = True
                            btnGoBootAPP.Enabled = True
                        End If

                    End If 'not INI
                    ComboBox_CRIS.Visible = True
                    ComboBox_NND.Visible = True
                    If mNND <> _WARNING Then
                        ComboBox_CRIS.Enabled = False
                        ' find_CRIS gives a 1-based position, and the subtraction makes it the
                        ' 0-based SelectedIndex.
                        ComboBox_CRIS.SelectedIndex = find_CRIS(_nnd) - 1 'index0=0
                    End If

                Else
                    ' A node with a real serial gets the load action, and the CRIS and NND
                    ' selectors are hidden.
                    btnBootEvent.Text = "Load APP"
                    btnBootEvent.Enabled = True
                    ComboBox_CRIS.Visible = False
                    ComboBox_NND.Visible = False
                    ' A name shorter than 4 characters, such as the "-" placeholder set above,
                    ' gets no context menu and no Go button.
                    If arrCAN(mCAN).arrNND(mNND).Name.Length >= 4 Then ' first in list is empty

                        cmBoot.MenuItems.Clear()
                        cmBoot.MenuItems.Add("Boot Update", AddressOf cmsBoot_BootUpdate)


                        'boot info
                        If Mid(arrCAN(mCAN).arrNND(mNND).Name, 1, 4) = "BOOT" Then
                            btnGoBootAPP.Text = "Go APP"
                        Else
                            btnGoBootAPP.Text = "Go BOOT"
                        End If
                        btnGoBootAPP.Visible = True
                        btnGoBootAPP.Enabled = True
                    Else
                        btnGoBootAPP.Visible = False
                    End If ' Nothing - no list

                    '
                    ' find NND in db
                    '
                    For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                        If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                            ' Combobox_Path
                            bootPathBOOT = el.Elements("NND_PathBOOT").Value & ""
                            bootPathAPP = el.Elements("NND_PathAPP").Value & ""
                            bootPathHASH = el.Elements("NND_PathHASH").Value & ""
                            bootFLASHUtil = el.Elements("NND_FLASHUtil").Value & ""
                            Exit For
                        End If
                    Next


                End If
            Else 'empty data from main controller
                ' No boot data: all identity boxes are blanked and the event button is hidden.
                MaskedTextBox_BootVer.Text = ""
                mtbBootType.Text = ""
                mtbBootCode.Text = ""
                mtbBootRevHW.Text = ""
                btnBootEvent.Visible = False
            End If 'empty

            ' A real node only displays its linked HW_Mark. The box is locked here, and again
            ' below for non-developers.
            If mNND <> _WARNING Then
                For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                    If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                        ' find nnd type, find code
                        For Each e In xdocDB.Element("Table").Element("HW").Elements("Element")
                            If el.Elements("NND_HW").Value = e.Elements("ID_HW").Value Then
                                cbBootHW.Text = e.Elements("HW_Mark").Value & ""
                            End If
                        Next
                        Exit For
                    End If
                Next
                ' device ID unique - no more same device
                cbBootHW.Enabled = False
            End If 'else- only for object, not warning


        End If 'virtualNND


        ' developer mode of userstate
        If BOOT_isDeveloper(mCAN, mNND) Then
            chbBootDeveloper.Enabled = True
        Else
            chbBootDeveloper.Enabled = False
            chbBootDeveloper.CheckState = CheckState.Unchecked
        End If

        'If not Developer account
        If Not isDeveloper Then
            ' This account-wide rule comes last, so it overrides any enabling above.
            cbBootHW.Enabled = False
        End If

        ' The CRC option is copied to all three image sections each time a node is shown.
        bootINFO.APP.crc = CheckBox_MakeCRC.Checked
        bootINFO.BOOT.crc = CheckBox_MakeCRC.Checked
        bootINFO.DATA.crc = CheckBox_MakeCRC.Checked


        ' Only virtual nodes other than slot &HFF re-read the login from the registry and check
        ' registration.
        If mNND <> &HFF And arrCAN(mCAN).arrNND(mNND).virtual Then
            readLoginFromRegistry()
            checkRegistration(True)
        End If
    End Sub

    ''' <summary>
    ''' Fills the list once with every HW_Mark in database order. A non-empty list returns at once,
    ''' so marks added to the database later appear only after the list is emptied.
    ''' </summary>
    Private Sub cbBootHW_Init()
        If (cbBootHW.Items.Count > 0) Then Exit Sub
        cbBootHW.Items.Clear()
        For Each e In xdocDB.Element("Table").Element("HW").Elements("Element")
            cbBootHW.Items.Add(e.Elements("HW_Mark").Value & "")
        Next
    End Sub

    ''' <summary>
    ''' The TextChanged handler is attached only while the box has focus, so text set by code in
    ''' View_BOOT_Detail does not write to the database; LostFocus detaches it.
    ''' </summary>
    Private Sub cbBootHW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBootHW.GotFocus
        AddHandler cbBootHW.TextChanged, AddressOf cbBootHW_SelectedIndexChanged
    End Sub

    Private Sub cbBootHW_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBootHW.LostFocus
        RemoveHandler cbBootHW.TextChanged, AddressOf cbBootHW_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Runs on TextChanged through the handler attached on focus. It counts HW rows whose mark
    ''' equals the text, and only one exact match relinks. Example: with marks A, B, A, typing B
    ''' gives ct = 1 and the node's NND_HW becomes B's ID_HW; typing A gives ct = 2, and unknown
    ''' text gives ct = 0, so nothing changes.
    ''' </summary>
    Private Sub cbBootHW_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ct As Integer = 0
        Dim hwNew As New XElement("Element", "")
        For Each el In xdocDB.Element("Table").Element("HW").Elements("Element")
            If el.Elements("HW_Mark").Value = cbBootHW.Text Then
                ct += 1
                hwNew = el
            End If
        Next
        ' The link is rewritten only when the node's current NND_HW points to an existing HW row,
        ' and the file is saved after the rewrite.
        For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
            If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                ' Combobox_Path
                For Each hw In xdocDB.Element("Table").Element("HW").Elements("Element")
                    If el.Elements("NND_HW").Value = hw.Elements("ID_HW").Value Then
                        If ct = 1 Then
                            el.Elements("NND_HW").Value = hwNew.Elements("ID_HW").Value
                            xdocDB.Save(xdocDBfilename)
                        End If
                    End If
                Next
                Exit For
            End If
        Next
        ' Redraws the panel with the new link, passing mNND.
        If ct = 1 Then View_BOOT_Detail(mNND)
    End Sub

    ''' <summary>
    ''' Unlocks only when the serial is all F or all 0, that is, when the shown values came from the
    ''' database.
    ''' </summary>
    Private Sub mtbBootType_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbBootType.DoubleClick
        If arrCAN(mCAN).arrNND(mNND).SerialStr = "FFFFFFFF" _
                OrElse arrCAN(mCAN).arrNND(mNND).SerialStr = "00000000" Then

            mtbBootType.ReadOnly = False
            mtbBootType.BackColor = Drawing.Color.FromName("Window")
        End If
    End Sub

    Private Sub mtbBootType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbBootType.LostFocus

        ' Runs only after a double-click unlocked the box. It locks the box again, then writes
        ' HW_Type into the HW row linked to nndfilter's NND row, which every node sharing that
        ' ID_HW also uses. Save errors are shown, but the new text stays in the in-memory XML.
        If Not mtbBootType.ReadOnly Then
            mtbBootType.ReadOnly = True
            mtbBootType.BackColor = Drawing.Color.FromName("Control")
            For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                    ' find nnd type, find code
                    For Each hw In xdocDB.Element("Table").Element("HW").Elements("Element")
                        If el.Elements("NND_HW").Value = hw.Elements("ID_HW").Value Then
                            Try
                                hw.Elements("HW_Type").Value = mtbBootType.Text
                                xdocDB.Save(xdocDBfilename)
                            Catch ex As Exception
                                System.Windows.Forms.MessageBox.Show("The database could not be saved: " & ex.Message)
                            End Try
                        End If
                    Next
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same unlock rule as the type box: only database-filled values can be edited.
    ''' </summary>
    Private Sub mtbBootCode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbBootCode.DoubleClick
        If arrCAN(mCAN).arrNND(mNND).SerialStr = "FFFFFFFF" _
                OrElse arrCAN(mCAN).arrNND(mNND).SerialStr = "00000000" Then

            mtbBootCode.ReadOnly = False
            mtbBootCode.BackColor = Drawing.Color.FromName("Window")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the type box: lock again, then write HW_Code to the shared HW row of nndfilter.
    ''' Errors are shown to the user.
    ''' </summary>
    Private Sub mtbBootCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbBootCode.LostFocus
        ' The ReadOnly test keeps an ordinary loss of focus from rewriting HW_Code.
        If Not mtbBootCode.ReadOnly Then
            mtbBootCode.ReadOnly = True
            mtbBootCode.BackColor = Drawing.Color.FromName("Control")
            For Each el In xdocDB.Element("Table").Element("NND").Elements("Element")
                If el.Elements("NND_Number").Value = CStr(nndfilter) Then
                    ' find nnd type, find code
                    For Each hw In xdocDB.Element("Table").Element("HW").Elements("Element")
                        If el.Elements("NND_HW").Value = hw.Elements("ID_HW").Value Then
                            Try
                                hw.Elements("HW_Code").Value = mtbBootCode.Text
                                xdocDB.Save(xdocDBfilename)
                            Catch ex As Exception
                                System.Windows.Forms.MessageBox.Show("The database could not be saved: " & ex.Message)
                            End Try
                        End If
                    Next
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same unlock rule for the hardware revision box.
    ''' </summary>
    Private Sub mtbBootRevHW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbBootRevHW.DoubleClick
        If arrCAN(mCAN).arrNND(mNND).SerialStr = "FFFFFFFF" _
                OrElse arrCAN(mCAN).arrNND(mNND).SerialStr = "00000000" Then
            mtbBootRevHW.ReadOnly = False
            mtbBootRevHW.BackColor = Drawing.Color.FromName("Window")
        End If

    End Sub

#End Region

End Class
