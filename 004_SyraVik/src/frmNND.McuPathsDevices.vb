' Lets the user pick a microcontroller and program for the current node, edit the node's mark,
' remark, file paths and flash utility, and view the device list, all inside the XML table
' database held in xdocDB. The node is identified by mNND: each handler finds the NND row whose
' NND_Number equals mNND, writes one child, saves xdocDB to xdocDBfilename and calls ViewGroup_NND
' to reload the controls and window title. Buttons showing "..." work as two-click toggles: the
' first click opens an editor, the second commits, through PressUpdateButton or the MCU combo box.
' Choosing an MCU creates the NND row when none exists, assigns a program from the PROG rows of
' that MCU, then redraws the MCU and device groups. Config_Devices fills the checked device list
' from the Devices and DevicesSize tables, and its mouse handler sets valid_check by where the
' click landed.
Partial Public Class frmNND
    Inherits System.Windows.Forms.Form
#Region "#### Change MCU ####"
    ''' <summary>
    ''' The first click shows the MCU combo and switches the caption to "&lt;"; the second click
    ''' hides it and applies the chosen name. If the combo is empty on the second click, the method
    ''' exits before ViewGroup_NND runs.
    ''' </summary>
    Private Sub Button_ChangeMCU_Click(sender As System.Object, e As System.EventArgs) Handles Button_ChangeMCU.Click
        If Button_ChangeMCU.Text = "..." Then
            ComboBox_SelectMSU.Visible = True
            Button_ChangeMCU.Text = "<"
        Else
            ComboBox_SelectMSU.Visible = False
            Button_ChangeMCU.Text = "..."
            If (0 < ComboBox_SelectMSU.Text.Length) Then
                Dim answID_MCU As String = ""
                ' The loop has no Exit For, so if two MCU rows share a name the last one's ID
                ' wins; with no match answID_MCU stays "" and nothing is written.
                For Each elemDB As XElement In xdocDB.Element("Table").Element("MCU").Elements("Element")
                    If elemDB.Elements("MCU_Name").Value = ComboBox_SelectMSU.Text Then
                        answID_MCU = elemDB.Elements("ID_MCU").Value
                    End If
                Next
                If (answID_MCU <> "") Then
                    Dim countNND As Integer = 0
                    Dim countPROG As Integer = 0
                    Dim newNndRow As XElement
                    ' Every row with this node number gets the new MCU, and countNND records
                    ' whether any row exists; 0 means a fresh row is built below.
                    For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                        If elemDB.Elements("NND_Number").Value = mNND Then
                            countNND += 1
                            elemDB.Elements("NND_MCU").Value = answID_MCU
                        End If
                    Next
                    mMCU = answID_MCU
                    ' The row object is created in every case so the program step can add to it,
                    ' but it is appended to the table only when countNND is 0.
                    newNndRow = <Element></Element>
                    If (countNND = 0) Then
                        newNndRow.Add(New XElement("ID_NND", idNND))
                        newNndRow.Add(New XElement("NND_Number", mNND))
                        newNndRow.Add(New XElement("NND_CAN", mCAN))
                        newNndRow.Add(New XElement("NND_CRIS", find_CRIS(mNND)))
                        newNndRow.Add(New XElement("NND_MCU", mMCU))
                        newNndRow.Add(New XElement("NND_Mark"))
                        newNndRow.Add(New XElement("NND_Remark"))
                        newNndRow.Add(New XElement("NND_PathAPP"))
                        newNndRow.Add(New XElement("NND_PathBOOT"))
                        newNndRow.Add(New XElement("NND_PathHASH"))
                        newNndRow.Add(New XElement("NND_PathOBJ"))
                        newNndRow.Add(New XElement("NND_FLASHUtil"))
                        newNndRow.Add(New XElement("NND_Manufacture"))
                        newNndRow.Add(New XElement("NND_OBJs"))
                        newNndRow.Add(New XElement("NND_OBJmodelID"))
                        newNndRow.Add(New XElement("NND_Filter"))
                        newNndRow.Add(New XElement("NND_HW"))
                        For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                            If elemDB.Elements("NND_Number").Value = mNND Then
                                idNND = elemDB.Elements("ID_NND").Value
                                Exit For
                            End If
                        Next
                    End If

                    ' The number of programs for this MCU picks the case below: none sets NND_PROG
                    ' to 1, one assigns that program, more than one assigns the first and shows
                    ' Button_ChangePROG so the user can cycle.
                    For Each elemDB As XElement In xdocDB.Element("Table").Element("PROG").Elements("Element")
                        If (elemDB.Elements("PROG_MCU").Value = answID_MCU) Then
                            countPROG += 1
                        End If
                    Next

                    Select Case countPROG
                        Case 0
                            Button_ChangePROG.Visible = False
                            If (countNND = 0) Then
                                newNndRow.Add(New XElement("NND_PROG", 1))
                            Else
                                For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                                    If (elemDB.Elements("NND_Number").Value = mNND) Then
                                        elemDB.Elements("NND_PROG").Value = 1
                                        Exit For
                                    End If
                                Next
                            End If
                        Case 1
                            Button_ChangePROG.Visible = False
                            If (countNND = 0) Then
                                For Each elemDB As XElement In xdocDB.Element("Table").Element("PROG").Elements("Element")
                                    If (elemDB.Elements("PROG_MCU").Value = answID_MCU) Then
                                        newNndRow.Add(New XElement("NND_PROG", elemDB.Elements("ID_PROG").Value))
                                        Exit For
                                    End If
                                Next
                            Else
                                ' Only the first row with this node number is changed here, and it
                                ' takes the first program of the MCU; both Exit For statements
                                ' stop after that single assignment.
                                For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                                    If (elemDB.Elements("NND_Number").Value = mNND) Then
                                        For Each elemDB1 As XElement In xdocDB.Element("Table").Element("PROG").Elements("Element")
                                            If (elemDB1.Elements("PROG_MCU").Value = answID_MCU) Then
                                                elemDB.Elements("NND_PROG").Value = elemDB1.Elements("ID_PROG").Value
                                                Exit For
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                            End If
                        Case Is > 1
                            'Select program from my_prog
                            Button_ChangePROG.Visible = True
                            ' A new record is not in the table yet, so it is searched after the table,
                            ' and it gets its NND_PROG child here.
                            For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element").Concat({newNndRow})
                                ' SetElementValue adds NND_PROG when the child is missing, which
                                ' is the case for a new row, since its child list above has no
                                ' NND_PROG.
                                If (elemDB.Elements("NND_Number").Value = mNND) Then
                                    For Each elemDB1 As XElement In xdocDB.Element("Table").Element("PROG").Elements("Element")
                                        If (elemDB1.Elements("PROG_MCU").Value = answID_MCU) Then
                                            elemDB.SetElementValue("NND_PROG", elemDB1.Elements("ID_PROG").Value)
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                    End Select

                    ' The new row is appended only after its program child is set, then one save
                    ' covers all edits before the MCU and device groups are redrawn.
                    If (countNND = 0) Then
                        xdocDB.Element("Table").Element("NND").Add(newNndRow)
                    End If
                    xdocDB.Save(xdocDBfilename)
                    ViewGroup_MCU()
                    Config_Devices()
                End If
                ' Clearing the combo makes the next opening start with no selection.
                ComboBox_SelectMSU.ResetText()
            Else
                Exit Sub
            End If
        End If
        ViewGroup_NND()
    End Sub
    ''' <summary>
    ''' Acts only while the MCU editor is open, when its button shows "&lt;". It finds the program
    ''' currently assigned to node mNND and replaces it with the next PROG element, e.g. with IDs 1,
    ''' 2, 3 in table order a node at 2 moves to 3, and a node at 3 wraps to 1.
    ''' </summary>
    Private Sub Button_ChangePROG_Click(sender As System.Object, e As System.EventArgs) Handles Button_ChangePROG.Click
        If Button_ChangeMCU.Text <> "..." Then
            Dim counter As Integer = 0
            Dim nElem As XElement
            For Each elemPROG As XElement In xdocDB.Element("Table").Element("PROG").Elements("Element")
                For Each elemNND As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                    If (elemNND.Elements("NND_Number").Value = mNND) Then
                        If (elemPROG.Elements("ID_PROG").Value = elemNND.Elements("NND_PROG").Value) Then
                            Try
                                ' NextNode walks sibling nodes in document order, so this steps
                                ' through the whole PROG table, not only programs of the node's
                                ' MCU. After the last PROG element First throws, and the exception
                                ' sends the choice back to the first PROG element.
                                nElem = elemPROG.ElementsAfterSelf().First() ' [next](set)
                            Catch ex As Exception
                                nElem = xdocDB.Element("Table").Element("PROG").Element("Element")
                            End Try
                            elemNND.Elements("NND_PROG").Value = nElem.Elements("ID_PROG").Value
                            xdocDB.Save(xdocDBfilename)
                            counter += 1
                            Exit For
                        End If
                    End If
                Next
                ' Without this exit the outer loop would reach the next program, which now matches
                ' the new NND_PROG, and advance the node again, so it would jump several steps per
                ' click.
                If (counter > 0) Then Exit For
            Next
            ' Runs even when no row or program matched, so the MCU group is redrawn on every click
            ' in edit mode.
            ViewGroup_MCU()
        End If
    End Sub
#End Region

#Region "#### GroupNND ####"
    ''' <summary>
    ''' Resets the title suffix and disables the edit buttons first, so a node with no stored row
    ''' shows a bare title and cannot be edited.
    ''' </summary>
    Private Sub ViewGroup_NND()
        Me.ContextMenuCommon.MenuItems.Clear()
        tempstr = "" 'NND_Mark] NND_Remark
        Button_NND_Mark.Enabled = False
        Button_NND_Discription.Enabled = False
        Button_PathBOOT.Enabled = False
        Button_PathAPP.Enabled = False
        Button_PathHASH.Enabled = False
        Button_FLASHUtil.Enabled = True
        ' Only the first row with this node number is shown; when none exists the text fields keep
        ' whatever they showed before.
        For Each elemDB As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
            If elemDB.Elements("NND_Number").Value = mNND Then

                TextBox_NND_Mark.Text = elemDB.Elements("NND_Mark").Value
                ToolTip1.SetToolTip(TextBox_NND_Mark, TextBox_NND_Mark.Text)

                TextBox_NND_Discription.Text = elemDB.Elements("NND_Remark").Value
                ToolTip1.SetToolTip(TextBox_NND_Discription, TextBox_NND_Discription.Text)

                Label_NND_PathAPP.Text = elemDB.Elements("NND_PathAPP").Value
                ' The stored paths are copied into bootINFO so they match the row shown on screen.
                bootINFO.APP.pathHex = Label_NND_PathAPP.Text
                ToolTip1.SetToolTip(Label_NND_PathAPP, Label_NND_PathAPP.Text)

                Label_NND_PathBOOT.Text = elemDB.Elements("NND_PathBOOT").Value
                bootINFO.BOOT.pathHex = Label_NND_PathBOOT.Text
                ToolTip1.SetToolTip(Label_NND_PathBOOT, Label_NND_PathBOOT.Text)

                Label_NND_PathHASH.Text = elemDB.Elements("NND_PathHASH").Value
                bootINFO.DATA.pathHex = Label_NND_PathHASH.Text
                ToolTip1.SetToolTip(Label_NND_PathHASH, Label_NND_PathHASH.Text)

                TextBox_NND_FLASHUtil.Text = elemDB.Elements("NND_FLASHUtil").Value
                ToolTip1.SetToolTip(TextBox_NND_FLASHUtil, TextBox_NND_FLASHUtil.Text)

                ToolTip1.SetToolTip(Button_OBJ_PathFile, elemDB.Elements("NND_PathOBJ").Value)

                ' For mark "A1" and remark "pump" this gives "    [A1] pump", appended to the
                ' title below.
                tempstr = "    [" & elemDB.Elements("NND_Mark").Value & "] " & elemDB.Elements("NND_Remark").Value
                Button_NND_Mark.Enabled = True
                Button_NND_Discription.Enabled = True
                Button_PathAPP.Enabled = True
                Button_PathHASH.Enabled = True
                Button_FLASHUtil.Enabled = True

                Exit For
            End If
        Next
        ' The title is built after the loop, so it is set both for a found row and for an empty
        ' suffix.
        Me.Text = "CAN #" & mCAN & "    NND #" & byteHEX(mNND) & tempstr
    End Sub
#Region "#### Path for boot ####"
    ''' <summary>
    ''' Same pattern as the APP and HASH handlers: a chosen file goes into the matching boot
    ''' variable and the node's row, then the group is reloaded.
    ''' </summary>
    Private Sub Button_PathBOOT_Click(sender As System.Object, e As System.EventArgs) Handles Button_PathBOOT.Click
        Dim pf As String
        pf = SelectFile(g_PathDeviceDataBase)
        ' Cancelling the dialog returns "", which leaves the variable and the database unchanged;
        ' a chosen path is kept in bootPathBOOT even if no row matches mNND.
        If pf <> "" Then bootPathBOOT = pf
        If (pf <> "") Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    elem.Elements("NND_PathBOOT").Value = pf
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ViewGroup_NND()
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen file in bootPathAPP and NND_PathAPP of the node's row.
    ''' </summary>
    Private Sub Button_PathAPP_Click(sender As System.Object, e As System.EventArgs) Handles Button_PathAPP.Click
        Dim pf As String
        pf = SelectFile(g_PathDeviceDataBase)
        If pf <> "" Then bootPathAPP = pf
        If (pf <> "") Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    elem.Elements("NND_PathAPP").Value = pf
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ViewGroup_NND()
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen file in bootPathHASH and NND_PathHASH of the node's row.
    ''' </summary>
    Private Sub Button_PathHASH_Click(sender As System.Object, e As System.EventArgs) Handles Button_PathHASH.Click
        Dim pf As String
        pf = SelectFile(g_PathDeviceDataBase)
        If pf <> "" Then bootPathHASH = pf
        If (pf <> "") Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    elem.Elements("NND_PathHASH").Value = pf
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ViewGroup_NND()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' On the first press PressUpdateButton makes the box editable and returns False, and
    ''' ViewGroup_NND then reloads the stored value into it. On the second press non-empty text is
    ''' saved; empty text saves nothing and the reload restores the stored value.
    ''' </summary>
    Private Sub Button_FLASHUtil_Click(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Button_FLASHUtil.MouseDown
        If (PressUpdateButton(Button_FLASHUtil, TextBox_NND_FLASHUtil)) Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    bootFLASHUtil = TextBox_NND_FLASHUtil.Text
                    elem.Elements("NND_FLASHUtil").Value = TextBox_NND_FLASHUtil.Text
                    xdocDB.Save(xdocDBfilename)
                    ' The object list is redrawn at its current selection so it reflects the new
                    ' utility.
                    CheckListOBJ.ViewList_OBJ(CheckListOBJ.SelectedIndex)
                    Exit For
                End If
            Next
        End If
        ViewGroup_NND()
    End Sub
    ''' <summary>
    ''' Returns the chosen file name, or "" when the dialog is closed without OK; every caller
    ''' treats "" as no choice. RestoreDirectory puts the process's current directory back after the
    ''' dialog.
    ''' </summary>
    Private Function SelectFile(ByVal _path As String, Optional ByVal _filter As String = "HEX files (*.hex)|*.hex", Optional ByVal _save As Boolean = False) As String
        OpenFileDialog1.InitialDirectory = _path
        OpenFileDialog1.Filter = _filter
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return OpenFileDialog1.FileName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' The mark is cut to 8 characters, e.g. "ABCDEFGHIJ" is stored as "ABCDEFGH", and
    ''' ViewGroup_NND then shows the cut value.
    ''' </summary>
    Private Sub Button_NND_Mark_Click(sender As System.Object, e As System.EventArgs) Handles Button_NND_Mark.Click
        If PressUpdateButton(Button_NND_Mark, TextBox_NND_Mark) = True Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    elem.Elements("NND_Mark").Value = Microsoft.VisualBasic.Left(TextBox_NND_Mark.Text, 8)
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ViewGroup_NND()
        End If
    End Sub
    ''' <summary>
    ''' The remark is cut to 64 characters before it is stored; the reload shows the cut text.
    ''' </summary>
    Private Sub Button_NND_Discription_Click(sender As System.Object, e As System.EventArgs) Handles Button_NND_Discription.Click
        If PressUpdateButton(Button_NND_Discription, TextBox_NND_Discription) = True Then
            For Each elem As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If elem.Elements("NND_Number").Value = mNND Then
                    elem.Elements("NND_Remark").Value = Microsoft.VisualBasic.Left(TextBox_NND_Discription.Text, 64)
                    xdocDB.Save(xdocDBfilename)
                    Exit For
                End If
            Next
            ViewGroup_NND()
        End If
    End Sub
    ''' <summary>
    ''' Two-state toggle shared by the edit buttons: from "..." it switches to "&gt;" and makes the
    ''' box an editable, framed field aligned with the button, returning False; from "&gt;" it
    ''' restores the flat read-only look, 3 pixels lower, and returns True only for non-empty text.
    ''' </summary>
    Private Function PressUpdateButton(ByVal _button As Button, _textbox As TextBox) As Boolean
        If _button.Text = "..." Then
            _button.Text = ">"
            _textbox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
            _textbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            _textbox.Top = _button.Top
            _textbox.ReadOnly = False
            Return False
        Else
            _button.Text = "..."
            _textbox.BackColor = System.Drawing.SystemColors.Control
            _textbox.BorderStyle = System.Windows.Forms.BorderStyle.None
            _textbox.Top = _button.Top + 3
            _textbox.ReadOnly = True
            ' Returning False for empty text means these callers can never clear a stored value;
            ' they save only on True.
            If Len(_textbox.Text) > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

#End Region

#Region "#### GroupDevices ####"
    ''' <summary>
    ''' Rebuilds the list from scratch each call, so items always follow the current Devices and
    ''' DevicesSize tables.
    ''' </summary>
    Private Sub Config_Devices(Optional ByVal selIndex As Integer = -1)
        CheckedListBox_Devices.Items.Clear()
        ' When the first Devices element has no content, the list stays empty and the check flags
        ' keep their previous values.
        If (xdocDB.Element("Table").Element("Devices").Element("Element").IsEmpty) Then
        Else
            ' update_check is raised only while items are added and lowered afterwards;
            ' valid_check is left True.
            valid_check = True
            update_check = True
            Dim itemText As String
            Dim tempinsert As Boolean = False
            For Each elemID As XElement In xdocDB.Element("Table").Element("Devices").Elements("Element")
                tempinsert = False
                ' Appending eight spaces then taking eight characters gives a fixed-width column,
                ' e.g. "PLC" becomes "PLC     " and longer names are cut.
                itemText = Microsoft.VisualBasic.Left(elemID.Elements("Name_Device").Value & "        ", 8)
                ' Each DevicesSize row with a matching ID adds a checked item; itemText is not
                ' reset between matches, so a second match shows the first type followed by the
                ' second.
                For Each elem As XElement In xdocDB.Element("Table").Element("DevicesSize").Elements("Element")
                    If elem.Elements("id_Device").Value = elemID.Elements("ID_Device").Value Then
                        itemText = itemText & Microsoft.VisualBasic.vbTab & Microsoft.VisualBasic.Left(elem.Elements("Type_Device").Value & "        ", 16)
                        itemText = itemText & Microsoft.VisualBasic.vbTab & "r"
                        tempinsert = True
                        CheckedListBox_Devices.Items.Add(itemText, True)
                    End If
                Next
                ' A device with no size row appears once, unchecked.
                If tempinsert = False Then
                    CheckedListBox_Devices.Items.Add(itemText, False)
                End If

            Next
            update_check = False
            ' The default of -1 leaves the selection as cleared by the rebuild.
            If selIndex <> -1 Then CheckedListBox_Devices.SelectedIndex = selIndex
        End If
    End Sub
    ''' <summary>
    ''' Selects the item under the cursor for any mouse button, and for the left button records
    ''' whether the click hit the check box.
    ''' </summary>
    Private Sub CheckedListBox_Devices_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox_Devices.MouseDown
        Dim p As New System.Drawing.Point(e.X, e.Y)
        ' Find the index of the item at this point.
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                ' A square at the item's left edge, as wide as ItemHeight, is taken as the check
                ' box: a left click there sets valid_check True, elsewhere False; right and other
                ' buttons leave it unchanged.
                If e.X > CheckedListBox_Devices.ItemHeight Then
                    valid_check = False
                Else
                    valid_check = True
                End If
            Case System.Windows.Forms.MouseButtons.Right
            Case Else
        End Select
        ' IndexFromPoint gives -1 below the last item, so clicking empty space clears the
        ' selection.
        CheckedListBox_Devices.SelectedIndex = CheckedListBox_Devices.IndexFromPoint(p)
        CheckedListBox_Devices.Refresh()
    End Sub
#End Region


End Class
