' Backs one part of the NND form with an XML database held in xdocDB: the device checklist and its
' binary-file path, per-object marks and remarks, the XAF byte grid, and the ISP chip controls
' with their CRIS and NND pickers. Device handlers first call FindID_SelectedDevice, which sets
' the shared mDevice; the lookups then go from Devices through DevicesSize to NDD_Devices. Object
' edits write to the OBJ table, save the whole document to xdocDBfilename and redraw CheckListOBJ.
' DataGrid_XAF_Config builds the table styles that DataGrid_XAF_Resize and the cell handlers later
' use. ComboBox_CRIS_FILL supplies the items that ComboBox_NND_FILL parses.
Imports System.Xml.Linq
Partial Public Class frmNND
    Inherits System.Windows.Forms.Form
#Region "NND"
#Region "Declaration"

#End Region

    Private Sub CheckedListBox_Devices_MouseUp( _
                    ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.MouseEventArgs _
                    ) Handles CheckedListBox_Devices.MouseUp
        ' Config_Devices runs again for the current row only while valid_check is set.
        If valid_check Then Config_Devices(CheckedListBox_Devices.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Moves the selected device on to another of its types in NDD_Devices. Example: a device whose
    ''' DevicesSize rows hold types 3, 5 and 7 gets mType = 3, and the first NDD_Devices record of
    ''' type 3 is retyped to 5. With fewer than two types nothing changes.
    ''' </summary>
    Private Sub CheckedListBox_Devices_DoubleClick( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles CheckedListBox_Devices.DoubleClick
        FindID_SelectedDevice()
        Dim Devices_id_count As Integer = 0
        Dim xe_CurrentDevice, xe_CurrentDeviceType, xe_NextDeviceType As XElement
        ' Scratch container. XElement.Add copies an element that already has a parent, so the
        ' DevicesSize table itself is not changed.
        Dim xe_Devices As New XElement("DevicesSize", "")
        For Each xe_CurrentDeviceType In xdocDB.Element("Table").Element("DevicesSize").Elements("Element")
            If xe_CurrentDeviceType.Elements("id_Device").Value = mDevice Then
                Devices_id_count += 1
                If Devices_id_count = 1 Then
                    ' mType is the type of the first matching DevicesSize row.
                    mType = xe_CurrentDeviceType.Elements("ID_TypeDevice").Value
                End If
                xe_Devices.Add(xe_CurrentDeviceType)
            End If
        Next
        If Devices_id_count >= 2 Then
            For Each xe_CurrentDeviceType In xe_Devices.Elements("Element")
                If xe_CurrentDeviceType.Elements("ID_TypeDevice").Value = mType Then
                    Try
                        ' The following type. After the last type First throws, and the catch
                        ' wraps to the first type in the list.
                        xe_NextDeviceType = xe_CurrentDeviceType.ElementsAfterSelf.First
                    Catch ex As Exception
                        xe_NextDeviceType = xe_Devices.Element("Element")
                    End Try
                    ' Only the first NDD_Devices record of the current type is retyped, because of
                    ' the Exit For below.
                    For Each xe_CurrentDevice In xdocDB.Element("Table").Element("NDD_Devices").Elements("Element")
                        If xe_CurrentDevice.Elements("id_TypeDevice").Value = mType Then
                            xe_CurrentDevice.Elements("id_TypeDevice").Value = xe_NextDeviceType.Elements("ID_TypeDevice").Value
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
            ' Config_Devices is called only when a switch was possible.
            Config_Devices(CheckedListBox_Devices.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Shows the Path_BIN_File of the selected device. The chain is Devices by ID_Device, then its
    ''' first DevicesSize row, then the first NDD_Devices record of that row's type.
    ''' </summary>
    Private Sub CheckedListBox_Devices_SelectedIndexChanged( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
            ) Handles CheckedListBox_Devices.SelectedIndexChanged
        Dim valid_PathBIN As Boolean = False
        FindID_SelectedDevice()
        ' If the first Devices element is empty, nothing is done and the label and button keep
        ' their state.
        If xdocDB.Element("Table").Element("Devices").Element("Element").IsEmpty = False Then
            For Each xe_Devices In xdocDB.Element("Table").Element("Devices").Elements("Element")
                If xe_Devices.Elements("ID_Device").Value = mDevice Then
                    ' This is set as soon as the device is found in Devices. If no DevicesSize or
                    ' NDD_Devices row matches, the label keeps its previous text.
                    valid_PathBIN = True
                    For Each xe_DevicesSize In xdocDB.Element("Table").Element("DevicesSize").Elements("Element")
                        If xe_DevicesSize.Elements("id_Device").Value = xe_Devices.Elements("ID_Device").Value Then
                            For Each xe_NDD_Devices In xdocDB.Element("Table").Element("NDD_Devices").Elements("Element")
                                If xe_NDD_Devices.Elements("id_TypeDevice").Value = xe_DevicesSize.Elements("ID_TypeDevice").Value Then
                                    Label_Device_PathBIN.Text = xe_NDD_Devices.Elements("Path_BIN_File").Value
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
            If valid_PathBIN Then
                Button_PathBIN.Enabled = True
            Else
                Label_Device_PathBIN.Text = "-"
                Button_PathBIN.Enabled = False
            End If
        End If
    End Sub

    Private Sub CheckedListBox_Devices_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox_Devices.ItemCheck
    End Sub

    Private Sub FindID_SelectedDevice()
        ' The device name is the text before the first space of the item, for example "ABC 12"
        ' gives "ABC". An item needs a space: with none, InStr returns 0 and Left receives -1,
        ' which throws.
        Dim DeviceName As String = Strings.Left(CheckedListBox_Devices.SelectedItem.ToString, InStr(CheckedListBox_Devices.SelectedItem.ToString, " ") - 1)
        ' The loop does not exit, so with duplicate names the last match wins. With no match,
        ' mDevice keeps its earlier value.
        For Each xe_Devices In xdocDB.Element("Table").Element("Devices").Elements("Element")
            If xe_Devices.Elements("Name_Device").Value = DeviceName Then
                mDevice = xe_Devices.Elements("ID_Device").Value
            End If
        Next
    End Sub

    Private Sub Button_PathBIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PathBIN.Click

    End Sub

#Region "OBj"
    Private Sub CheckListOBJ_ChangeOBJ(ByVal _obj As Byte) Handles CheckListOBJ.ChangeSelectOBJ
        ' Mark and description cannot be edited for a _WARNING object, but both text boxes are
        ' still filled from ControlOBJ.
        If _obj = _WARNING Then
            Button_OBJ_Mark.Enabled = False
            Button_OBJ_Discription.Enabled = False
        Else
            Button_OBJ_Mark.Enabled = True
            Button_OBJ_Discription.Enabled = True
        End If
        TextBox_OBJ_Mark.Text = ControlOBJ.Mark
        TextBox_OBJ_Discription.Text = ControlOBJ.Help
    End Sub
    Private Sub CheckListOBJ_ChangeFilterOBJ(ByVal _obj As Byte) Handles CheckListOBJ.ChangeFilterOBJ
        ' A filter change only asks evCAN to refresh its recordsets.
        evCAN.CauseEvent_RecordsetsRefresh()
    End Sub
    Private Sub Button_OBJ_Mark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OBJ_Mark.Click
        ' Nothing is written unless PressUpdateButton returns True.
        If PressUpdateButton(Button_OBJ_Mark, TextBox_OBJ_Mark) Then
            Dim search = 0
            For Each xe_OBJ In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                ' A record is keyed by NND and object number together, both compared as strings.
                If xe_OBJ.Elements("OBJ_NND").Value = CStr(idNND) And xe_OBJ.Elements("OBJ_Number").Value = CStr(CheckListOBJ.OBJ) Then
                    search += 1
                    ' Marks are cut to 8 characters. A record created below holds the mark, an
                    ' empty remark and the filter off, as listOBJ makes them; a record without a
                    ' mark gets one here.
                    xe_OBJ.SetElementValue("OBJ_Mark", Strings.Left(TextBox_OBJ_Mark.Text, 8))
                    Exit For
                End If
            Next
            If search = 0 Then
                Dim xe_Element As New XElement("Element", "")
                xe_Element.Add(New XElement("OBJ_NND", idNND))
                xe_Element.Add(New XElement("OBJ_Number", CheckListOBJ.OBJ))
                xe_Element.Add(New XElement("OBJ_Mark", Strings.Left(TextBox_OBJ_Mark.Text, 8)))
                xe_Element.Add(New XElement("OBJ_Remark", ""))
                xe_Element.Add(New XElement("OBJ_Filter", False))
                xdocDB.Element("Table").Element("OBJ").Add(xe_Element)
            End If
            ' The whole document is saved after each edit. The list is then redrawn with its
            ' current selection.
            xdocDB.Save(xdocDBfilename)
            CheckListOBJ.ViewList_OBJ(CheckListOBJ.SelectedIndex)
        End If
    End Sub
    Private Sub Button_OBJ_Discription_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OBJ_Discription.Click
        If PressUpdateButton(Button_OBJ_Discription, TextBox_OBJ_Discription) Then
            Dim search = 0
            For Each xe_OBJ In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                If xe_OBJ.Elements("OBJ_NND").Value = CStr(idNND) And xe_OBJ.Elements("OBJ_Number").Value = CStr(CheckListOBJ.OBJ) Then
                    search += 1
                    ' Remarks are cut to 64 characters; a record without a remark gets one here.
                    xe_OBJ.SetElementValue("OBJ_Remark", Strings.Left(TextBox_OBJ_Discription.Text, 64))
                    Exit For
                End If
            Next
            ' A new record gets an empty mark and the filter off, the same layout as the mark
            ' handler uses.
            If search = 0 Then
                Dim xe_Element As New XElement("Element", "")
                xe_Element.Add(New XElement("OBJ_NND", idNND))
                xe_Element.Add(New XElement("OBJ_Number", CheckListOBJ.OBJ))
                xe_Element.Add(New XElement("OBJ_Mark", ""))
                xe_Element.Add(New XElement("OBJ_Remark", Strings.Left(TextBox_OBJ_Discription.Text, 64)))
                xe_Element.Add(New XElement("OBJ_Filter", False))
                xdocDB.Element("Table").Element("OBJ").Add(xe_Element)
            End If
            xdocDB.Save(xdocDBfilename)
            CheckListOBJ.ViewList_OBJ(CheckListOBJ.SelectedIndex)
        End If
    End Sub

    Private Sub TextBox_ALL_OBJ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_ALL_OBJ.KeyDown
        ' Only Enter commits the value.
        If e.KeyCode = Keys.Enter Then
            For Each xe_NND In xdocDB.Element("Table").Element("NND").Elements("Element")
                If xe_NND.Elements("NND_Number").Value = CStr(mNND) Then
                    ' The typed text is read as hex and stored in decimal, for example "1F" is
                    ' saved as "31" and read back as 31. Empty or non-hex text, or a value above
                    ' FF, is ignored. The match uses NND_Number alone, and only the first match is
                    ' updated.
                    Try
                        xe_NND.Elements("NND_OBJs").Value = CByte("&h" & TextBox_ALL_OBJ.Text)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    ' The in-memory count is reloaded from the stored decimal text, so memory and
                    ' file hold the same value.
                    arrCAN(mCAN).arrNND(mNND).OBJs = CByte(xe_NND.Elements("NND_OBJs").Value)
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ' The list is redrawn even when no NND_Number matched, but not when the hex parse
            ' failed.
            CheckListOBJ.ViewList_OBJ(-1)
        End If
    End Sub

#End Region
#Region "XAF"
    ''' <summary>
    ''' Builds dt_XAF and its grid style from the XAF elements. It must run only once, because a
    ''' second call would add dt_XAF to ds_XAF again and re-add the same columns, and both raise
    ''' exceptions.
    ''' </summary>
    Private Sub DataGrid_XAF_Config()
        Dim drow As DataRow
        dt_XAF.Clear()
        ds_XAF.Tables.Add(dt_XAF)
        dt_XAF.Columns.Add("Adr", GetType(String))
        dt_XAF.Columns.Add("Byte", GetType(String))
        dt_XAF.Columns.Add("Default", GetType(String))
        dt_XAF.Columns.Add("Hex", GetType(String))
        dt_XAF.Columns.Add("OK", GetType(Boolean))
        ' Adr is unique and limited to 2 characters, one byte in hex. Byte holds a name of up to 8
        ' characters.
        dt_XAF.Columns(0).Unique = True
        dt_XAF.Columns(0).MaxLength = 2
        dt_XAF.Columns(1).MaxLength = 8
        dt_XAF.Columns(2).MaxLength = 2
        dt_XAF.Columns(3).MaxLength = 2

        dt_XAF.DefaultView.AllowDelete = False
        dt_XAF.DefaultView.AllowNew = False

        For Each xe_XAF In xdocDB.Element("Table").Element("XAF").Elements("Element")
            drow = dt_XAF.NewRow()
            drow.Item("Adr") = byteHEX(xe_XAF.Elements("XAF_Adr").Value)
            drow.Item("Byte") = xe_XAF.Elements("XAF_Name").Value
            drow.Item("Default") = byteHEX(xe_XAF.Elements("XAF_Default").Value)
            ' The editable Hex column starts at "FF" in ISP mode and "--" otherwise.
            drow.Item("Hex") = IIf(isISP, "FF", "--")
            drow.Item("OK") = xe_XAF.Elements("XAF_Enable").Value
            dt_XAF.Rows.Add(drow)
        Next
        DataGrid_XAF.DataSource = dt_XAF

        dgs.MappingName = dt_XAF.TableName
        DataGrid_XAF.TableStyles.Add(dgs)
        ' The style is found again by the name "XAF", so dt_XAF.TableName must be "XAF". The
        ' lookups by column name below rely on the grid having made a column style for each dt_XAF
        ' column.
        dgs = DataGrid_XAF.TableStyles("XAF")
        dgs.AlternatingBackColor = Color.WhiteSmoke

        With DirectCast(dgs.GridColumnStyles("Adr"), DataGridTextBoxColumn)
            .Alignment = HorizontalAlignment.Center
            .ReadOnly = True
        End With
        With DirectCast(dgs.GridColumnStyles("Byte"), DataGridTextBoxColumn)
            .Alignment = HorizontalAlignment.Left
            .ReadOnly = True
        End With
        With DirectCast(dgs.GridColumnStyles("Hex"), DataGridTextBoxColumn)
            .Alignment = HorizontalAlignment.Center
            .ReadOnly = False
            .Format = "#00"
        End With
        With DirectCast(dgs.GridColumnStyles("Default"), DataGridTextBoxColumn)
            .Alignment = HorizontalAlignment.Center
            .ReadOnly = True
            .HeaderText = "Def."
        End With
        With DirectCast(dgs.GridColumnStyles("OK"), DataGridBoolColumn)
            .Alignment = HorizontalAlignment.Center
            .AllowNull = False
            .ReadOnly = False
        End With
        ' Widths are set by index in column order: Adr, Byte, Default, Hex, OK.
        DataGrid_XAF_Resize()
        DataGrid_XAF.RowHeadersVisible = False
        DataGrid_XAF.CaptionVisible = False

        dgs.PreferredRowHeight = DataGrid_XAF.Font.Height
        dgs.RowHeaderWidth = 16
        dgs.RowHeadersVisible = False

        ' Handlers are attached last, so filling the rows above does not trigger them.
        AddHandler dt_XAF.ColumnChanging, AddressOf XAF_ColumnChanging
        AddHandler dt_XAF.ColumnChanged, AddressOf XAF_ColumnChanged
    End Sub
    Private Sub DataGrid_XAF_Resize()
        DataGrid_XAF.TableStyles("XAF").GridColumnStyles(0).Width = 25
        DataGrid_XAF.TableStyles("XAF").GridColumnStyles(1).Width = 50
        DataGrid_XAF.TableStyles("XAF").GridColumnStyles(2).Width = 25
        DataGrid_XAF.TableStyles("XAF").GridColumnStyles(3).Width = 25
        DataGrid_XAF.TableStyles("XAF").GridColumnStyles(4).Width = 25
    End Sub
    Private Sub DataGrid_XAF_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid_XAF.Enter
        ' Entering the grid applies the same selection and column jump as a cell change.
        DataGrid_XAF_CurrentCellChanged(sender, e)
    End Sub
    Private Sub DataGrid_XAF_Layout( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.LayoutEventArgs _
            ) Handles DataGrid_XAF.Layout

        ' The SizeWE cursor shows that a column border is being dragged. The fixed widths are
        ' applied again, so any user resize is undone.
        If DataGrid_XAF.Cursor Is Cursors.SizeWE Then
            DataGrid_XAF_Resize()
        End If
    End Sub

    Private Sub DataGrid_XAF_CurrentCellChanged( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs _
                ) Handles DataGrid_XAF.CurrentCellChanged
        Dim dg As DataGrid = DataGrid_XAF
        ' The Adr text is read as hex, for example "1A" sets mXAF to 26.
        mXAF = CByte("&H" & DataGrid_XAF.Item(dg.CurrentCell.RowNumber, 0))
        dg.Select(DataGrid_XAF.CurrentCell.RowNumber)
        ' There are 5 columns, so Count-2 is Hex (3) and Count-1 is OK (4). A click on Adr, Byte
        ' or Default (0–2) moves to OK. That move raises this event again, which then stops
        ' because the column is 4.
        If dg.CurrentCell.ColumnNumber < dt_XAF.Columns.Count - 2 Then
            dg.CurrentCell = New DataGridCell(dg.CurrentCell.RowNumber, dt_XAF.Columns.Count - 1)
            dg = Nothing
        End If
    End Sub
    Private Sub DataGrid_XAF_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid_XAF.MouseDown
        Dim aPoint As New Point(e.X, e.Y)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
        End Select
    End Sub
    Private Sub DataGrid_XAF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid_XAF.MouseUp
    End Sub

    Private Sub XAF_ColumnChanging( _
                ByVal sender As Object, _
                ByVal e As System.Data.DataColumnChangeEventArgs _
                )
        With DataGrid_XAF
            ' The test uses the grid's current column rather than e.Column, so only edits made in
            ' Hex (column 3) are rewritten. Typed text is read as hex and formatted by byteHEX,
            ' for example "a" is 10. Text that is not hex makes CByte throw.
            If .CurrentCell.ColumnNumber = dt_XAF.Columns.Count - 2 Then
                e.ProposedValue = byteHEX(CByte("&H" & e.ProposedValue))
            End If
        End With
    End Sub
    Private Sub XAF_ColumnChanged( _
            ByVal sender As Object, _
            ByVal e As System.Data.DataColumnChangeEventArgs _
            )
    End Sub

#End Region

    Private Sub CheckBox_ISP_ON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ISP_ON.CheckedChanged

        ' For NND &HFF the box is held checked and only CRIS can be chosen. Re-checking raises
        ' this handler once more, and that pass finds it already Checked and stops.
        If mNND = &HFF Then
            CheckBox_ISP_ON.CheckState = CheckState.Checked
            ComboBox_CRIS.Enabled = True
        Else
            If CheckBox_ISP_ON.CheckState = CheckState.Checked Then
                ' The chip buttons are enabled and COMMAND 1 is raised through evCAN only if
                ' Go_ModeISP returns _OK.
                If modCC01.Go_ModeISP = _OK Then
                    CheckBox_ISP_ON.CheckState = CheckState.Checked
                    ea.COMMAND = 1
                    evCAN.CauseEvent_evRemoveNND(sender, ea)
                    ComboBox_CRIS.Enabled = False
                    Button_MCU_ERASE.Enabled = True
                    Button_MCU_INIT.Enabled = True
                End If
            Else
                ' Unchecking returns to smart mode and disables all ISP controls.
                modCC01.Go_ModeSmart()
                CheckBox_ISP_ON.CheckState = CheckState.Unchecked
                ComboBox_CRIS.Enabled = False
                Button_MCU_ERASE.Enabled = False
                Button_MCU_INIT.Enabled = False
            End If
        End If
    End Sub
    ' As the main window's # > Chip > Init and its Clear: programs the boot, XAF and fuses, or
    ' erases the chip, in ISP mode.
    Private Sub Button_MCU_INIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MCU_INIT.Click
        modCC01.ISP_PRG_BOOT_NND(mNND)
    End Sub
    Private Sub Button_MCU_ERASE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MCU_ERASE.Click
        ' Erase acts on mCRIS, not on the NND.
        modCC01.ISP_CHIP_ERASE(mCRIS)
    End Sub

    Private Sub ComboBox_CRIS_FILL()
        ComboBox_CRIS.Items.Clear()
        Dim nn As Integer = 0
        For Each xe_CRIS In xdocDB.Element("Table").Element("CRIS").Elements("Element")
            ' The first CRIS element is skipped. Each item reads "<id> - <name>", and
            ' ComboBox_NND_FILL parses the first two characters back as hex.
            If nn > 0 Then
                tempstr = byteHEX(xe_CRIS.Elements("ID_CRIS").Value) & " - " & xe_CRIS.Elements("CRIS_Name").Value
                ComboBox_CRIS.Items.Add(tempstr)
            End If
            nn = nn + 1
        Next
    End Sub
    Private Sub ComboBox_CRIS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_CRIS.SelectedIndexChanged
        ' With no CRIS selected, the NND picker is cleared and disabled.
        If ComboBox_CRIS.SelectedIndex = -1 Then
            ComboBox_NND.ResetText()
            ComboBox_NND.Enabled = False
        Else
            ComboBox_NND_FILL()
            ComboBox_NND.Enabled = True
        End If
    End Sub
    Private Sub ComboBox_NND_FILL()
        ComboBox_NND.ResetText()
        ComboBox_NND.Items.Clear()
        Dim min_NND As Integer
        For Each xe_CRIS In xdocDB.Element("Table").Element("CRIS").Elements("Element")
            ' The selected item's hex prefix is parsed and compared with ID_CRIS through VB's
            ' value conversion, for example "0A - …" matches ID_CRIS 10.
            If xe_CRIS.Elements("ID_CRIS").Value = CByte("&H" & Strings.Left(ComboBox_CRIS.SelectedItem, 2)) Then
                min_NND = xe_CRIS.Elements("min_NND").Value
                ' Adds every NND from min_NND to max_NND inclusive as hex, for example 16 to 18
                ' gives three items. The body runs before the test, so min_NND ≤ max_NND ≤ 255 is
                ' expected.
                Do
                    ComboBox_NND.Items.Add(byteHEX(CByte(min_NND)))
                    min_NND += 1
                Loop Until min_NND = xe_CRIS.Elements("max_NND").Value + 1
            End If
        Next
    End Sub
    Private Sub ComboBox_NND_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NND.SelectedIndexChanged

        ' Boot details are shown only when the picker sits on a container tagged "Boot" and has
        ' items. The text is read as hex.
        If ComboBox_NND.Parent.Tag = "Boot" And ComboBox_NND.Items.Count > 0 Then
            View_BOOT_Detail(CByte("&H" & ComboBox_NND.Text))
        End If
    End Sub

#End Region
End Class
