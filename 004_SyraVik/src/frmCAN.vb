' Shows each entry of the CAN table in the XML database xdocDB as a checked list row, lets the
' user edit the selected entry, and writes each change back to xdocDBfilename at once. Each row is
' built by joining the entry with the CAN_SPEED and CAN_PROTOCOL lookup tables, and the check mark
' mirrors CAN_Enable. Selecting a row sets myCAN, which every edit handler then uses to find the
' entry to change. After an edit is saved, ViewConfig_CAN rebuilds the list and restores the
' selection, which refreshes the labels and myCAN. The valid_check and update_check flags decide
' when a change to a check mark is saved to the file.
Imports System
Public Class frmCAN

    ' --------------------------------------------------
    ' - GLOBAL - Variables
    ' --------------------------------------------------
    Dim sqlstr As String
    ''' <summary>
    ''' Set by MouseDown: False when a left click lands right of the check box, so ItemCheck undoes
    ''' any toggle that is not on the box itself.
    ''' </summary>
    Private valid_check As Boolean
    ''' <summary>
    ''' True only while ViewConfig_CAN refills the list, so the checks set by Items.Add are not
    ''' saved back to the file.
    ''' </summary>
    Private update_check As Boolean
    ''' <summary>
    ''' ID_CAN of the entry being edited; ViewConfig_CAN leaves it at the last entry's ID until a
    ''' selection sets it again.
    ''' </summary>
    Private myCAN As Integer

    ' --------------------------------------------------
    ' - GLOBAL - Variables
    '   - function returns
    ' --------------------------------------------------
    Dim byteRet As Byte

    ' --------------------------------------------------
    ' - Event HwCAN
    ' --------------------------------------------------
    Private Sub evCAN_Hardware(ByVal _handle As Byte, ByVal _status As Integer)
        ' A hardware event redraws the list from the database and keeps the current row selected.
        ViewConfig_CAN(CheckedListBox_CAN.SelectedIndex)
    End Sub


    ''' <summary>
    ''' Runs on the shared evDispose event, so an outside signal can close and release this form.
    ''' </summary>
    Private Sub frmDispose()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub frmCAN_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Both handlers were added in Load; removing them stops the shared events from calling a
        ' form that has closed.
        RemoveHandler modHwCAN.hwCAN.eventCANhardware, AddressOf Me.evCAN_Hardware
        RemoveHandler evCAN.evDispose, AddressOf Me.frmDispose
    End Sub

    Private Sub frmCAN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' --------------------------------------------------
        ' - Load procedure
        ' --------------------------------------------------
        AddHandler modHwCAN.hwCAN.eventCANhardware, AddressOf Me.evCAN_Hardware
        AddHandler evCAN.evDispose, AddressOf Me.frmDispose


        Me.Text = "Config CAN"

        CheckedListBox_CAN.Top = border
        CheckedListBox_CAN.Left = border
        CheckedListBox_CAN.Width = Me.ClientSize.Width - (border * 2)
        ' The list is sized to show five rows; longer tables scroll.
        CheckedListBox_CAN.Height = CheckedListBox_CAN.ItemHeight * 5
        Call ViewConfig_CAN()

        TextBox_SelectNUMBER.Visible = False
        Button_ChangeNUMBER.Enabled = False


        ComboBox_SelectSPEED.ResetText()
        ' The combo boxes are filled in file order, and the change buttons depend on this to map
        ' SelectedIndex back to a table entry.
        For Each X As XElement In xdocDB.Element("Table").Element("CAN_SPEED").Elements("Element")
            ComboBox_SelectSPEED.Items.Add(X.<SPEED_Text>.Value)
        Next
        ComboBox_SelectSPEED.Visible = False
        Button_ChangeSPEED.Enabled = False

        ComboBox_SelectPROTOCOL.ResetText()
        For Each X As XElement In xdocDB.Element("Table").Element("CAN_PROTOCOL").Elements("Element")
            ComboBox_SelectPROTOCOL.Items.Add(X.<PROTOCOL_Name>.Value)
        Next
        ComboBox_SelectPROTOCOL.Visible = False
        Button_ChangePROTOCOL.Enabled = False

    End Sub

    Private Sub ViewConfig_CAN(Optional ByVal selIndex As Integer = -1)
        ' --------------------------------------------------
        ' - Configuration Table - Table [CAN]
        ' --------------------------------------------------
        Dim allEnteries As Integer = 0
        ' When the CAN table is empty, the sub exits before Items.Clear, so the list keeps
        ' whatever it showed before.
        For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
            allEnteries += 1
        Next
        If allEnteries = 0 Then
            Exit Sub
        End If

        CheckedListBox_CAN.Items.Clear()
        valid_check = True
        ' Must be set before the first Items.Add, because adding a checked item raises ItemCheck.
        update_check = True
        For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")

            ' Each pass overwrites myCAN, so the restore of the selection below is what sets it
            ' back to the chosen entry.
            myCAN = X.<ID_CAN>.Value
            Dim sTemp As String = "#" & myCAN & "   "

            For Each Y As XElement In xdocDB.Element("Table").Element("CAN_SPEED").Elements("Element")
                If Y.<ID_SPEED>.Value = X.<CAN_Speed>.Value Then
                    ' Pads and cuts the speed text to exactly 7 characters before the tab, so the
                    ' columns line up, e.g. "500k" becomes "500k" plus three spaces.
                    sTemp += Strings.Left(Y.<SPEED_Text>.Value & "       ", 7) & vbTab
                    Exit For
                End If
            Next

            For Each Y As XElement In xdocDB.Element("Table").Element("CAN_PROTOCOL").Elements("Element")
                If Y.<ID_RPOTOCOL>.Value = X.<CAN_Protocol>.Value Then
                    sTemp += Strings.Left(Y.<PROTOCOL_Name>.Value & "            ", 12)
                    Exit For
                End If
            Next

            ' The stored text "True" or "False" is converted to Boolean to set the check mark.
            If X.<CAN_Enable>.Value Then
                CheckedListBox_CAN.Items.Add(sTemp, True)
            Else
                CheckedListBox_CAN.Items.Add(sTemp, False)
            End If

        Next

        update_check = False

        ' The refill cleared the selection, so setting it here raises SelectedIndexChanged, which
        ' refreshes the labels and myCAN.
        If selIndex <> -1 Then
            CheckedListBox_CAN.SelectedIndex = selIndex
        End If

    End Sub

    Private Sub CheckedListBox_CAN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox_CAN.SelectedIndexChanged

        ' IndexFromPoint in MouseDown returns -1 for a click below the last row, so this branch
        ' also runs then: it clears the labels and closes any open editor.
        If CheckedListBox_CAN.SelectedIndex = -1 Then

            Label_MODULE.Text = "-"
            Label_NUMBER.Text = "-"
            Label_SPEED.Text = "-"
            Label_PROTOCOL.Text = "-"

            TextBox_SelectNUMBER.Visible = False
            Button_ChangeNUMBER.Text = "..."
            Button_ChangeNUMBER.Enabled = False

            ComboBox_SelectSPEED.Visible = False
            Button_ChangeSPEED.Text = "..."
            Button_ChangeSPEED.Enabled = False

            ComboBox_SelectPROTOCOL.Visible = False
            Button_ChangePROTOCOL.Text = "..."
            Button_ChangePROTOCOL.Enabled = False

            Exit Sub
        End If

        Button_ChangeSPEED.Enabled = True
        Button_ChangePROTOCOL.Enabled = True
        Button_ChangeNUMBER.Enabled = True

        ' Maps the row to its entry by position, so this relies on ID_CAN values running 1, 2, 3
        ' in list order; row 0 finds the entry with ID_CAN 1.
        myCAN = CheckedListBox_CAN.SelectedIndex + 1
        For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
            If X.<ID_CAN>.Value = myCAN Then

                For Each Y As XElement In xdocDB.Element("Table").Element("CAN_MODULE").Elements("Element")
                    If Y.<ID_MODULE>.Value = X.<CAN_TypeModule>.Value Then
                        Label_MODULE.Text = Y.<MODULE_Manufacture>.Value & "  " & Y.<MODULE_Name>.Value & " (" & Y.<MODULE_Model>.Value & ")"
                        Exit For
                    End If
                Next

                For Each Y As XElement In xdocDB.Element("Table").Element("CAN_SPEED").Elements("Element")
                    If Y.<ID_SPEED>.Value = X.<CAN_Speed>.Value Then
                        Label_SPEED.Text = Y.<SPEED_Text>.Value
                        Exit For
                    End If
                Next

                For Each Y As XElement In xdocDB.Element("Table").Element("CAN_PROTOCOL").Elements("Element")
                    If Y.<ID_RPOTOCOL>.Value = X.<CAN_Protocol>.Value Then
                        Label_PROTOCOL.Text = Y.<PROTOCOL_Name>.Value
                        Exit For
                    End If
                Next

                ' --------------------------------------------------
                ' - Label_NUMBER
                ' --------------------------------------------------
                Label_NUMBER.Text = X.<CAN_NumModule>.Value
                ' Stops at the first entry with a matching ID.
                Exit For

            End If
        Next

    End Sub

    Private Sub CheckedListBox_CAN_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox_CAN.MouseDown
        ' --------------------------------------------------
        ' - MouseDown
        ' --------------------------------------------------
        Dim pos As New Point(e.X, e.Y)
        Select Case e.Button
            Case MouseButtons.Left
                ' A click no wider than one item height is treated as a click on the check box;
                ' anything to the right only selects the row.
                If (e.X > CheckedListBox_CAN.ItemHeight) Then
                    valid_check = False
                Else
                    valid_check = True
                End If
            Case MouseButtons.Right

        End Select
        ' Setting the selection here updates myCAN through SelectedIndexChanged, so ItemCheck
        ' writes to the clicked row.
        CheckedListBox_CAN.SelectedIndex = CheckedListBox_CAN.IndexFromPoint(pos)

    End Sub

    Private Sub CheckedListBox_CAN_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox_CAN.ItemCheck
        ' --------------------------------------------------
        ' - Update file parameter
        ' --------------------------------------------------
        If update_check Then
            Exit Sub
        End If

        ' Putting back CurrentValue cancels the toggle, so clicking a row's text does not enable
        ' or disable it.
        If valid_check = False Then
            e.NewValue = e.CurrentValue
            Exit Sub
        End If

        For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
            If X.<ID_CAN>.Value = myCAN Then
                If e.NewValue = Windows.Forms.CheckState.Checked Then
                    X.<CAN_Enable>.Value = True
                Else
                    X.<CAN_Enable>.Value = False
                End If
                ' The whole document is saved on every toggle, so the file always matches the
                ' list.
                xdocDB.Save(xdocDBfilename)
                Exit For
            End If
        Next
    End Sub

    Private Sub Button_ChangeNUMBER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ChangeNUMBER.Click
        Dim sNum As Byte
        Dim SearchTRUE As Integer = 0
        ' The button text tells the two modes apart: "..." opens the editor filled with the
        ' current value, and "<" commits the edit and closes it.
        If Button_ChangeNUMBER.Text = "..." Then
            TextBox_SelectNUMBER.Visible = True
            Button_ChangeNUMBER.Text = "<"
            TextBox_SelectNUMBER.Text = Label_NUMBER.Text

        Else
            TextBox_SelectNUMBER.Visible = False
            Button_ChangeNUMBER.Text = "..."

            ' --------------------------------------------------
            ' - Check New Module Number on the CAN Bus
            ' --------------------------------------------------
            sNum = Lbyte(CInt(Val(TextBox_SelectNUMBER.Text)))
            ' Any number except 255 must not already be used by an entry, including the one being
            ' edited; on a match the sub exits without saving or redrawing. Text that does not
            ' parse goes through Val as 0.
            If sNum <> 255 Then
                For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                    If X.<CAN_NumModule>.Value = sNum Then
                        SearchTRUE += 1
                        Exit Sub
                    End If
                Next
            End If

            ' Stores the number on the entry whose ID is myCAN, then saves.
            For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                If X.<ID_CAN>.Value = myCAN Then

                    X.<CAN_NumModule>.Value = sNum
                    xdocDB.Save(xdocDBfilename)
                    Exit For

                End If
            Next
            ' The redraw keeps the row selected, so the number label shows the saved value.
            ViewConfig_CAN(CheckedListBox_CAN.SelectedIndex)

        End If
    End Sub

    Private Sub Button_ChangeSPEED_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ChangeSPEED.Click

        ' The same two-mode toggle as the number button, with a combo box as the editor.
        If Button_ChangeSPEED.Text = "..." Then
            ComboBox_SelectSPEED.Visible = True
            Button_ChangeSPEED.Text = "<"
            ComboBox_SelectSPEED.Text = Label_SPEED.Text
        Else

            ' --------------------------------------------------
            ' - Change Table - Table [CAN_SPEED]
            ' --------------------------------------------------
            ComboBox_SelectSPEED.Visible = False
            Button_ChangeSPEED.Text = "..."

            ' When no item is selected, nothing is saved and the list is not redrawn.
            If ComboBox_SelectSPEED.SelectedIndex <> -1 Then

                For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                    If X.<ID_CAN>.Value = myCAN Then

                        For Each Y As XElement In xdocDB.Element("Table").Element("CAN_SPEED").Elements("Element")
                            ' The new speed is written only when the entry's current speed ID
                            ' exists in CAN_SPEED; an entry with an unknown speed ID is left
                            ' unchanged.
                            If Y.<ID_SPEED>.Value = X.<CAN_Speed>.Value Then
                                ' The combo box was filled in CAN_SPEED file order, so
                                ' SelectedIndex is the entry's position in that order; its ID is saved.
                                X.<CAN_Speed>.Value = xdocDB.Element("Table").Element("CAN_SPEED").Elements("Element").ElementAt(ComboBox_SelectSPEED.SelectedIndex).<ID_SPEED>.Value
                                xdocDB.Save(xdocDBfilename)
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                ' Redraws the rows so the speed column and the label show the new value.
                ViewConfig_CAN(CheckedListBox_CAN.SelectedIndex)

            End If

        End If

    End Sub

    Private Sub Button_ChangePROTOCOL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ChangePROTOCOL.Click

        If Button_ChangePROTOCOL.Text = "..." Then
            ComboBox_SelectPROTOCOL.Visible = True
            Button_ChangePROTOCOL.Text = "<"
            ComboBox_SelectPROTOCOL.Text = Label_PROTOCOL.Text
        Else

            ' --------------------------------------------------
            ' - Change Table - Table [CAN_PROTOCOL]
            ' --------------------------------------------------
            ComboBox_SelectPROTOCOL.Visible = False
            Button_ChangePROTOCOL.Text = "..."

            ' When no protocol is selected, the edit is dropped without saving.
            If ComboBox_SelectPROTOCOL.SelectedIndex <> -1 Then

                For Each X As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
                    If X.<ID_CAN>.Value = myCAN Then

                        For Each Y As XElement In xdocDB.Element("Table").Element("CAN_PROTOCOL").Elements("Element")
                            If Y.<ID_RPOTOCOL>.Value = X.<CAN_Protocol>.Value Then
                                ' The index maps to a table entry by file order, e.g.
                                ' SelectedIndex 1 takes the ID_RPOTOCOL of the second CAN_PROTOCOL
                                ' element; like the speed button, this only happens when the
                                ' current protocol ID matches an entry.
                                X.<CAN_Protocol>.Value = xdocDB.Element("Table").Element("CAN_PROTOCOL").Elements("Element").ElementAt(ComboBox_SelectPROTOCOL.SelectedIndex).<ID_RPOTOCOL>.Value
                                xdocDB.Save(xdocDBfilename)
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                ' Redraws so the protocol column and the label show the saved protocol.
                ViewConfig_CAN(CheckedListBox_CAN.SelectedIndex)

            End If
        End If


    End Sub

End Class
