' Handles CAN replies from a node's bootloader by filling the form's boot-detail fields, and loads
' node and microcontroller settings from the XML database into the form and into bootINFO.
' evCAN_MessInfo_UPDATE first moves itself onto the UI thread, then branches on the message
' identifier: a change of serial resets the shown boot data, and the other identifiers fill in
' version, date and number fields. The date and number replies set the Date01updated,
' Date02updated and MNupdated flags before checkRegistration is called. Config_ConnectDB and
' ViewGroup_MCU read the Table sections of xdocDB for the node chosen by mNND. ViewGroup_MCU also
' sets isBoot, isISP and bootINFO's memory layout, and the reply handler relies on these values.
Imports System.IO
Imports CANpie
Imports SyraVik.modStartUp
Imports SyraVik.modCAN
Imports SyraVik.modBoot
Imports SyraVik.modNND

Partial Public Class frmNND
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Receives the identifier and data bytes of one CAN reply for the node at mNND on channel
    ''' mCAN, and updates the controls that match that identifier.
    ''' </summary>
    Private Sub evCAN_MessInfo_UPDATE(ByVal _id As Integer, ByVal _data As Byte())
        ' Controls may only be touched on the thread that created them, so a call from another
        ' thread is passed back through Invoke with the same two arguments. Invoke waits until
        ' that UI-thread call has finished.
        If Me.InvokeRequired = True Then
            Dim d As New evCAN_MessInfo_UPDATE_SAFE(AddressOf evCAN_MessInfo_UPDATE)
            Dim args() As Object = {_id, _data}
            Me.Invoke(d, args)
        Else
            Select Case _id
                Case &H10000000
                    ' Each of the first four data bytes goes through byteHEX, and the four results
                    ' are joined into the serial text that is compared below.
                    Dim serial As String = byteHEX(_data(0)) & byteHEX(_data(1)) & byteHEX(_data(2)) & byteHEX(_data(3))
                    If serial <> "41505020" Then ' PP12 бутлоадер и приложение не отвечают
                        ' A serial that differs from the one on screen means another device is
                        ' answering. All boot fields go back to blank mask placeholders and grey
                        ' colours, so values from the earlier device are not shown.
                        If Me.Text_NND_Serial.Text <> serial Then 'потеряна связь
                            mtbBootType.Text = " " : mtbBootCode.Text = " " : mtbBootRevHW.Text = "  "
                            mtbBootType.ForeColor = Color.FromName("Control")
                            mtbBootCode.ForeColor = Color.FromName("Control")
                            mtbBootRevHW.ForeColor = Color.FromName("Control")
                            mtbBootMN.Text = "____-____-____-____"
                            mtbBootDate01.Text = "__-__-__"
                            mtbBootDate02.Text = "__-__-__"
                            mtbBootMN.ForeColor = Color.FromName("GrayText")
                            mtbBootDate01.ForeColor = Color.FromName("GrayText")
                            mtbBootDate02.ForeColor = Color.FromName("GrayText")
                            mtbBootMN.BackColor = Color.FromName("Control")
                            mtbBootDate01.BackColor = Color.FromName("Control")
                            mtbBootDate02.BackColor = Color.FromName("Control")
                        End If
                        ' prevserial holds the last serial handled here, so the registration steps
                        ' run once for each new device and not on every repeat of the same reply.
                        If serial <> prevserial Then 'Новое устройство
                            prevserial = serial
                            If btnRegister.Visible Then ' если кнопка регистрации видна, т.е. учет
                                gotoBoot() : AllowAllUpdate()
                                getLastMN() : getDate02() ' opened only in DB if MN not assnd and BootDate02 not loaded
                                If chbAutoInit.Checked Then
                                    btnRegister_Click(New Object, New System.EventArgs) 'Register automaticaly 
                                End If
                            End If

                            ' For node 255, prevserial is cleared again. The next reply, even with
                            ' the same serial, then counts as new, and the block runs again on
                            ' every such reply.
                            If mNND = 255 Then
                                prevserial = ""
                                If chbAutoInit.Checked Then
                                    btnBootEvent_Click(btnBootEvent, New System.EventArgs)
                                End If
                            End If
                        End If
                        Me.Text_NND_Serial.Text = serial
                    End If
                    ' isBoot is set from the MCU's IAP flag in ViewGroup_MCU.
                    If isBoot Then View_BOOT_Detail(mNND)

                Case &H10002000 ' respond BOOT to coundown event
                    ' The outer test has already passed at this point, so clearing KeepBoot below
                    ' only affects later replies, and the isBooting check still runs for this one.
                    If arrCAN(mCAN).arrNND(mNND).KeepBoot Then
                        If arrCAN(mCAN).arrNND(mNND).ReturnAPP Then 'Переход в приложение
                            arrCAN(mCAN).arrNND(mNND).ReturnAPP = False
                            arrCAN(mCAN).arrNND(mNND).KeepBoot = False
                        End If
                        If arrCAN(mCAN).arrNND(mNND).isBooting = False Then ' выход не в приложение, в Boot. Но не первый вход в Boot
                            ' The first five data bytes are read as characters and must spell
                            ' "BOOT " exactly, including the trailing space.
                            If Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & Chr(_data(4)) = "BOOT " Then
                                Dim KepingBoot As Integer = g_id_obj(&H400000, mNND, _ME, _OK)
                                ' Only send(0) is set, to _WARNING. The other seven bytes of the
                                ' eight-byte array stay zero.
                                Dim send(7) As Byte : send(0) = _WARNING
                                hwCAN.SendCanMsg(mCAN, KepingBoot, 128, 1, send)
                                Me.TextBox_ALL_OBJ.Enabled = False
                            End If
                        End If
                    End If

                Case &H10008000
                    If isBoot Then View_BOOT_Detail(mNND)

                Case &H10010000
                    ' The eight data bytes are taken as eight characters, one character per byte.
                    Me.mtbBootAppInfo.Text = Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & Chr(_data(4)) & Chr(_data(5)) & Chr(_data(6)) & Chr(_data(7))
                    If isBoot Then View_BOOT_Detail(mNND)

                Case &H10018000
                    ' This is a string comparison. For an F040 whose first version character is
                    ' "2", "2" < "3" holds and the CRC box is cleared; a letter such as "A" sorts
                    ' above "3" and leaves the box as it is.
                    If (bootINFO.MCU = "F040") AndAlso (charBootInfo(_data(0)) < "3") Then Me.CheckBox_MakeCRC.Checked = False
                    Me.MaskedTextBox_BootVer.Text = charBootInfo(_data(0)) & charBootInfo(_data(1)) & charBootInfo(_data(2)) & charBootInfo(_data(3))
                    Me.mtbBootType.Text = charBootInfo(_data(4))
                    Me.mtbBootCode.Text = charBootInfo(_data(5))
                    Me.mtbBootRevHW.Text = charBootInfo(_data(6)) & charBootInfo(_data(7))
                    mtbBootType.ForeColor = Color.FromName("WindowText")
                    mtbBootCode.ForeColor = Color.FromName("WindowText")
                    mtbBootRevHW.ForeColor = Color.FromName("WindowText")
                    If isBoot Then View_BOOT_Detail(mNND)

                Case &H10040000
                    ' This reply sets only its flag; checkRegistration runs after the second date
                    ' or the second half of the number.
                    mtbBootDate01.Text = Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & Chr(_data(4)) & Chr(_data(5)) & Chr(_data(6)) & Chr(_data(7))
                    mtbBootDate01.ForeColor = Color.FromName("ControlText")
                    mtbBootDate01.BackColor = Color.FromName("Control")
                    mtbBootDate01.ContextMenuStrip = Nothing
                    Date01updated = True

                Case &H10042000
                    mtbBootDate02.Text = Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & Chr(_data(4)) & Chr(_data(5)) & Chr(_data(6)) & Chr(_data(7))
                    mtbBootDate02.ForeColor = Color.FromName("ControlText")
                    mtbBootDate02.BackColor = Color.FromName("Control")
                    mtbBootDate02.ContextMenuStrip = Nothing
                    Date02updated = True
                    ' checkRegistration is called with False each time the second date arrives.
                    checkRegistration(False)

                Case &H10020000
                    ' The mask text "____-____-____-____" has 19 characters. This reply writes the
                    ' first nine ("ABCD-EFGH" from bytes "ABCDEFGH") and keeps the last ten with
                    ' Right, giving "ABCD-EFGH-____-____".
                    mtbBootMN.Text = Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & "-" & Chr(_data(4)) & Chr(_data(5)) & Chr(_data(6)) & Chr(_data(7)) & Microsoft.VisualBasic.Right(mtbBootMN.Text, 10)

                Case &H10022000
                    ' Left keeps the first ten characters, the first half plus its dash, and the
                    ' next nine come from this reply, so the two halves may arrive in either
                    ' order. Only this half sets MNupdated and calls checkRegistration.
                    mtbBootMN.Text = Microsoft.VisualBasic.Left(mtbBootMN.Text, 10) & Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & "-" & Chr(_data(4)) & Chr(_data(5)) & Chr(_data(6)) & Chr(_data(7))
                    mtbBootMN.ForeColor = Color.FromName("ControlText")
                    mtbBootMN.BackColor = Color.FromName("Control")
                    mtbBootMN.ContextMenuStrip = Nothing
                    MNupdated = True
                    checkRegistration(False)

                ' These two identifiers are named but do nothing, the same as any identifier that
                ' no case matches.
                Case &H1000C000, &H10014000
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The form is closed first and then disposed.
    ''' </summary>
    Private Sub frmDispose()
        Me.Close() : Me.Dispose()
    End Sub

    Private Sub Config_ConnectDB()
        Dim _NND As XElement : Dim _DEV As XElement
        Dim ADBcount As Integer : Dim DBcount As Integer
        For Each _NND In xdocDB.Element("Table").Element("NND").Elements("Element")
            ' The XML value is compared with the integer mNND through VB conversion. The first
            ' matching node sets idNND; if none matches, idNND keeps its earlier value.
            If _NND.Elements("NND_Number").Value = mNND Then idNND = _NND.Elements("ID_NND").Value : Exit For
        Next
        ADBcount = 0
        For Each _PROG In xdocDB.Element("Table").Element("PROG").Elements("Element") : ADBcount += 1 : Next
        ' The button for changing the program is shown only when the PROG table has two or more
        ' elements.
        If ADBcount > 1 Then Me.Button_ChangePROG.Visible = True Else Me.Button_ChangePROG.Visible = False
        Dim _MCU As XElement
        For Each _MCU In xdocDB.Element("Table").Element("MCU").Elements("Element")
            ' Only MCU elements with an ID above 0 are listed. Items are added without clearing
            ' the list first.
            If _MCU.Elements("ID_MCU").Value > 0 Then Me.ComboBox_SelectMSU.Items.Add(_MCU.Elements("MCU_Name").Value)
        Next
        sqlstr = "SELECT Count(Devices.ID_Device) AS [Count-ID_Device] FROM Devices;"
        DBcount = 0
        For Each _DEV In xdocDB.Element("Table").Element("Devices").Elements("Element") : DBcount += 1 : Next
        ' TypeDevicesCount is the number of Element entries under Devices in the XML document.
        TypeDevicesCount = DBcount
    End Sub

    Private Sub ViewGroup_MCU()
        ' This early isISP value holds only until a matching NND and MCU are found below, because
        ' those lines overwrite it.
        If mNND = 255 Then isISP = True
        Dim combosInISP As Boolean = False

        Dim _MCU As XElement
        For Each _NND In xdocDB.Element("Table").Element("NND").Elements("Element")
            If _NND.Elements("NND_Number").Value = mNND Then
                For Each _PROG In xdocDB.Element("Table").Element("PROG").Elements("Element")
                    If _NND.Elements("NND_PROG").Value = _PROG.Elements("ID_PROG").Value Then
                        Me.Label_MCU_AdrStartAPP.Text = "0x" & Hex(_PROG.Elements("PROG_AdrStartAPP").Value)
                        ' The "0x" prefix has two characters, so a length above 2 means Hex
                        ' produced digits. For example, "65536" shows as "0x10000" and Val gives
                        ' an offset of 65536.
                        If Me.Label_MCU_AdrStartAPP.Text.Length > 2 Then bootINFO.APP.offset = CInt(Val(_PROG.Elements("PROG_AdrStartAPP").Value))
                        Me.Label_MCU_SizeAPP.Text = "0x" & Hex(_PROG.Elements("PROG_SizeAPP").Value)
                        If Me.Label_MCU_SizeAPP.Text.Length > 2 Then bootINFO.APP.size = CInt(Val(_PROG.Elements("PROG_SizeAPP").Value))
                        Me.Label_MCU_AdrSmartBoot.Text = "0x" & Hex(_PROG.Elements("PROG_AdrSmartBoot").Value)
                        If Me.Label_MCU_AdrSmartBoot.Text.Length > 2 Then bootINFO.BOOT.offset = CInt(Val(_PROG.Elements("PROG_AdrSmartBoot").Value))
                        Me.Label_MCU_SizeSmartBoot.Text = "0x" & Hex(_PROG.Elements("PROG_SizeSmartBoot").Value)
                        If Me.Label_MCU_SizeSmartBoot.Text.Length > 2 Then bootINFO.BOOT.size = CInt(Val(_PROG.Elements("PROG_SizeSmartBoot").Value))
                        Exit For
                    End If
                Next
                For Each _MCU In xdocDB.Element("Table").Element("MCU").Elements("Element")
                    If _NND.Elements("NND_MCU").Value = _MCU.Elements("ID_MCU").Value Then
                        Me.Label_MCU_Famaly.Text = If(_MCU.Elements("MCU_Manufacture").Value, "")
                        Me.Label_MCU_Name.Text = If(_MCU.Elements("MCU_Name").Value, "")
                        'ReWrite modBoot->bootINFO      !!!      
                        If bootINFO.APP.offset > &HFFFFFF Then bootINFO.APP.remap = True ' Is Remaped. also see ->BootPortsStartAddress
                        If bootINFO.BOOT.offset > &HFFFFFF Then bootINFO.BOOT.remap = True ' BootLoader Is Remaped
                        Me.Label_MCU_Remap.Text = IIf(bootINFO.APP.remap, "Yes", "No")
                        bootINFO.MCU = If(_MCU.Elements("MCU_Model").Value, "")
                        Me.Label_MCU_IAP.Text = IIf(_MCU.Elements("MCU_IAP").Value = True, "Yes", "No")
                        Me.Label_MCU_ISP.Text = IIf(_MCU.Elements("MCU_ISP").Value = True, "Yes", "No")
                        ' The element text is converted to Boolean, so the stored "True" or
                        ' "False" decides whether IAP and ISP are enabled.
                        isBoot = _MCU.Elements("MCU_IAP").Value
                        isISP = _MCU.Elements("MCU_ISP").Value
                        ' View TabPage_ISP 
                        Try
                            ' If TabPage_ISP is not in the collection, IndexOf gives -1 and the
                            ' indexer throws. The Catch below swallows that, and combosInISP stays
                            ' False.
                            If _MCU.Elements("MCU_Model").Value = "CC01" Then
                                isISP = True ' Prot. CC01
                                Me.TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_ISP)).Enabled = True
                                ' A control has one parent, so adding these combo boxes here takes
                                ' them from their current group; combosInISP keeps them here below.
                                Me.GroupBox_ISP.Controls.Add(ComboBox_NND)
                                Me.GroupBox_ISP.Controls.Add(ComboBox_CRIS)
                                combosInISP = True
                            Else
                                isISP = False
                                Me.TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_ISP)).Enabled = False
                            End If
                        Catch ex As Exception
                        End Try
                        Exit For
                    End If
                Next
                ' Only the first NND element whose number matches mNND is used.
                Exit For
            End If
        Next

        Dim _note As String = ""
        For Each nndRow In xdocDB.Element("Table").Element("NND").Elements("Element")
            ' Here mNND is turned into a string, so node 5 matches the text "5".
            If nndRow.Elements("NND_Number").Value = CType(mNND, String) Then
                For Each _HW In xdocDB.Element("Table").Element("HW").Elements("Element")
                    ' The inner loop does not exit early, so if several HW elements match, the
                    ' last HW_Reserve value wins.
                    If nndRow.Elements("NND_HW").Value = _HW.Elements("ID_HW").Value Then _note = If(_HW.Elements("HW_Reserve").Value, "")
                Next
                Exit For
            End If
        Next

        If _note <> "" Then
            ' InStr returns the position of a match, and any non-zero position counts as True. A
            ' note holding both words, such as "Remote File", sets both flags.
            If InStr(_note, "Remote") Then bootINFO.remote = True
            If InStr(_note, "File") Then bootINFO.file = True
        End If

        ' When the combo boxes were not moved to the ISP group, they are placed in GroupBox_Boot,
        ' so they are always shown in one of the two groups.
        If Not combosInISP Then
            Me.GroupBox_Boot.Controls.Add(ComboBox_NND)
            Me.GroupBox_Boot.Controls.Add(ComboBox_CRIS)
        End If
        If isBoot Then
            If (mNND = 255 AndAlso isISP = False) Then
            End If
        Else
            ' Without IAP, the four layout labels read "-" even if the PROG lookup above filled
            ' them. The bootINFO offsets and sizes set earlier stay unchanged.
            If mNND = 255 Then Me.TabControl_NND.TabPages(TabControl_NND.TabPages.IndexOf(TabPage_BOOT)).Enabled = False
            Me.Label_MCU_AdrStartAPP.Text = "-" : Me.Label_MCU_SizeAPP.Text = "-"
            Me.Label_MCU_AdrSmartBoot.Text = "-" : Me.Label_MCU_SizeSmartBoot.Text = "-"
        End If
        If virtualNND = False Then
            Dim _str As String = ""
            ' Looks up the MCU element whose ID equals the idMCU stored for this node on channel
            ' mCAN, and keeps its model name in _note.
            For Each _MCU In xdocDB.Element("Table").Element("MCU").Elements("Element")
                If _MCU.Elements("ID_MCU").Value = arrCAN(mCAN).arrNND(mNND).idMCU Then _note = _MCU.Elements("MCU_Model").Value
            Next
            Select Case _str
                Case "CC01"
                Case "F040" ' gSMART3 2VN-32 module V3.2
                Case "ARM7"
                Case "C_M3"
                Case "C_M4"
                Case "C_M7"
            End Select
        End If
    End Sub

End Class
