' A checked list of the objects of one CAN node: each row shows the object number, its mark and
' optionally its remark, and each check box shows either a device status bit or a stored filter
' flag. FirstStart must run before Initialize, since it creates the context menu that ViewList_OBJ
' clears and subscribes to name and help frames from evCAN; Initialize then binds the node, looks
' up its database id and builds the rows. Name and help text arrive in pieces on those events, are
' buffered per object and folded into the rows by a one-shot timer and BeginInvoke. Selection
' drives three ctrlOBJ panels with the current object and the two chosen before it. Ticking a box
' either sends a CAN mask command or writes the filter flag to xdocDB, and status messages reach
' the boxes through WndProc.
Option Explicit On

Imports System

Public Class listOBJ

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first, so the designer components exist before the
        ' control is added to the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


    End Sub

    ''' <summary>
    ''' One tooltip is shared by all rows; SelectedIndexChanged replaces its text with the selected
    ''' object's name and help, and LostFocus clears it.
    ''' </summary>
    Private toolTip1 As New ToolTip

    '' '' global controls


    Private myOBJ2 As Byte = &HFF
    ''' <summary>
    ''' Selection history for the second and third panels: the OBJ values start at &amp;HFF, which
    ''' SelectedIndexChanged reads as no earlier selection and fills with the first index chosen.
    ''' </summary>
    Private myOBJ3 As Byte = &HFF
    Private myCAN2 As Byte
    Private myCAN3 As Byte
    Private myNND2 As Byte
    Private myNND3 As Byte

    '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' '' ''

    Dim ControlOBJ As ctrlOBJ
    ''' <summary>
    ''' Panels for the previously selected object and the one before it; they are only filled once
    ''' numofit shows enough earlier selections.
    ''' </summary>
    Dim ControlOBJ2 As ctrlOBJ
    Dim ControlOBJ3 As ctrlOBJ

    ''' <summary>
    ''' Counts SelectedIndexChanged runs that reached a valid index; at 1 or more the second panel
    ''' is filled, at 2 or more the third.
    ''' </summary>
    Dim numofit As Integer = 0

    Private myCAN As Byte              ' current CAN number
    Private myNND As Byte               ' current NND nomer
    ''' <summary>
    ''' Stays 0 if no database row matches the node, so later OBJ lookups then match rows stored
    ''' with OBJ_NND 0.
    ''' </summary>
    Private idNND As Integer = 0          ' Id DB->NND
    Private myOBJ As Byte               ' current OBJ number
    ''' <summary>
    ''' When set, rows and the tooltip also show the remark; toggled through isRemark.
    ''' </summary>
    Private bHelp As Boolean = False
    ''' <summary>
    ''' Chooses the meaning of the check boxes: True shows and edits the stored filter flag, False
    ''' shows and commands the device status bit selected by myCheckBitModelOBJ.
    ''' </summary>
    Private bCheckFiltr As Boolean = False
    ''' <summary>
    ''' Screen position of the first column and of the last placed object window, used by the
    ''' double-click handler to tile windows in rows.
    ''' </summary>
    Private firstpos As New Point(300, 50)
    Private lastpos As Point = firstpos
    ''' <summary>
    ''' Marks that the first and second panels showed before the latest selection, passed one panel
    ''' down on the next selection.
    ''' </summary>
    Private prevMark As String
    Private prevMark2 As String

    ''' <summary>
    ''' Gap added around each window when tiling; it is reset to 0 before each window is placed.
    ''' </summary>
    Private border_if_need As Integer = 0

    ''' <summary>
    ''' ChangeSelectOBJ carries the newly selected object, or _WARNING when nothing is selected;
    ''' ChangeFilterOBJ carries the object whose filter flag was ticked.
    ''' </summary>
    Public Event ChangeSelectOBJ(ByVal _obj As Byte)
    Public Event ChangeFilterOBJ(ByVal _obj As Byte)

    Private countOBJ As Integer
    Private TypeDevicesCount As Integer

    'events from listOBJ_CheckChange
    Private myCheckBitModelOBJ As MASK_OBJ_STATUS = MASK_OBJ_STATUS.enable

    ''' <summary>
    ''' Number of objects the node record in arrCAN declares; it sizes the name and help buffers,
    ''' while the row count comes from strucMyNND, or 128 for a virtual node.
    ''' </summary>
    Private allOBJ As Byte
    Private sqlstr As String
    Private tempstr As String

    ''' <summary>
    ''' Set on each left mouse press: True when the press lies within the first ItemHeight pixels,
    ''' the check box column. A tick is only accepted from there, and a double-click there opens no
    ''' window.
    ''' </summary>
    Private valid_check As Boolean
    Private update_check As Boolean
    Private strucMyNND As strucNND

    ''' <summary>
    ''' True when the node's serial string is all zero digits; such a node is listed with 128
    ''' objects.
    ''' </summary>
    Private virtualNND As Boolean = False
    ''' <summary>
    ''' Per object, True when a name or help string has just been completed and its row still needs
    ''' redrawing. The array is also the lock shared by the receive handlers and the redraw.
    ''' </summary>
    Private arrNewInfo() As Boolean
    Private arrName() As String                         ' all
    Private arrHelp() As String                         ' all
    Private arrHelpDB() As String                         ' all

    Private ContextMenu1 As ContextMenu

    ''' <summary>
    ''' Must run once before Initialize: it creates the context menu used by ViewList_OBJ and
    ''' SelectedIndexChanged, turns on the selection handler and subscribes to name and help frames.
    ''' A second call would subscribe each handler again.
    ''' </summary>
    Public Sub FirstStart()
        ContextMenu1 = New ContextMenu
        MyBase.ContextMenu = ContextMenu1
        CheckOnClick = True
        MyClass.isUpdate = True

        AddHandler evCAN.evSyraVik_NameOBJ, AddressOf Chip_NameOBJ
        AddHandler evCAN.evSyraVik_HelpOBJ, AddressOf Chip_HelpOBJ

    End Sub

    ''' <summary>
    ''' Undoes FirstStart's subscriptions; errors are ignored so closing does not throw.
    ''' </summary>
    Public Sub Close()
        Try
            MyClass.isUpdate = False

            RemoveHandler evCAN.evSyraVik_NameOBJ, AddressOf Chip_NameOBJ
            RemoveHandler evCAN.evSyraVik_HelpOBJ, AddressOf Chip_HelpOBJ

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Empties the list and detaches it from any node; the first panel is reset and disabled until
    ''' a new selection.
    ''' </summary>
    Public Sub Clear()
        Me.Items.Clear()
        myOBJ = _WARNING
        myCAN = 0
        myNND = 0

        If ControlOBJ IsNot Nothing Then
            ControlOBJ.Initialize(1, 0, 0)
            ControlOBJ.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Binds the list to one node and rebuilds it. The panels are kept for later selections, while
    ''' the name and help buffers are recreated, discarding text received for the previous node.
    ''' </summary>
    Public Sub Initialize(ByVal _can As Byte, ByVal _strucNND As strucNND, ByRef _ctrlOBJ As ctrlOBJ, ByRef _ctrlOBJ2 As ctrlOBJ, ByRef _ctrlOBJ3 As ctrlOBJ)
        myCAN = _can
        strucMyNND = _strucNND
        myNND = _strucNND.NND
        ControlOBJ = _ctrlOBJ
        ControlOBJ2 = _ctrlOBJ2
        ControlOBJ3 = _ctrlOBJ3
        idNND = 0
        ' Finds the node's database id; the XML values are strings compared numerically with the
        ' bytes, and the last matching row wins.
        For Each row As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
            If row.Elements("NND_Number").Value = myNND And _
               row.Elements("NND_CAN").Value = myCAN Then

                idNND = CInt(row.Elements("ID_NND").Value)
            End If
        Next
        ' A serial of eight zeros makes the node virtual, which ViewList_OBJ lists with 128 rows.
        If strucMyNND.SerialStr = "00000000" Then
            virtualNND = True
        Else
            virtualNND = False

        End If

        allOBJ = arrCAN(myCAN).arrNND(myNND).OBJs

        ' With allOBJ of 0 these bounds are -1, which gives empty arrays rather than an error.
        ReDim arrNewInfo(allOBJ - 1)
        ReDim arrHelp(allOBJ - 1)
        ReDim arrHelpDB(allOBJ - 1)
        ReDim arrName(allOBJ - 1)

        ViewList_OBJ()

        Exit Sub
    End Sub
    ''' <summary>
    ''' Collects an object's name from name frames. Byte 0 is the object index, and byte 1 is 0 on
    ''' the first piece, which clears the buffer, and nonzero on continuations. The bytes from 2 on
    ''' are appended as characters until a zero byte ends the string. For example, frames 5,0,65,66
    ''' and then 5,2,67,0 leave arrName(5) as AB, then ABC, and only the second frame flags row 5
    ''' for redrawing.
    ''' </summary>
    Private Sub Chip_NameOBJ(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data As Byte())
        If myCAN = _can AndAlso _
           myNND = _nnd AndAlso _
           _nnd <> 0 AndAlso _
           UBound(_data) >= 2 Then

            Dim obj As Byte = _data(0)
            If obj < Items.Count Then
                Dim b As Integer = _data(1)
                If b = 0 Then
                    If allOBJ > 0 Then
                        arrName(obj) = ""
                    End If

                End If
                ' Chr maps each byte through the current code page, so values above 127 depend on
                ' the system setting.
                For i = 2 To UBound(_data)
                    If _data(i) <> 0 Then
                        arrName(obj) &= Chr((_data(i)))
                        b += 1
                    Else
                        ' Only one redraw timer is pending at a time: the first completed string
                        ' starts a 20 ms one-shot timer, and strings completed before it fires are
                        ' only flagged, so a burst of frames costs one redraw.
                        SyncLock (arrNewInfo)
                            arrNewInfo(obj) = True
                            If newInfo Then
                                newInfo = False
                                TimerUpdate = New Threading.Timer(AddressOf OnTimerUpdate, _nnd, 20, 0)
                            End If
                        End SyncLock
                        Exit For
                    End If

                Next i

            End If

        End If
    End Sub
    ''' <summary>
    ''' Same framing as Chip_NameOBJ, filling arrHelp instead; both handlers share the redraw flags
    ''' and the timer.
    ''' </summary>
    Private Sub Chip_HelpOBJ(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data As Byte())
        If myCAN = _can AndAlso _
           myNND = _nnd AndAlso _
           _nnd <> 0 AndAlso _
           UBound(_data) >= 2 Then
            Dim obj As Byte = _data(0)
            If obj < Items.Count Then

                Dim b As Integer = _data(1)
                If b = 0 Then
                    If allOBJ > 0 Then
                        arrHelp(obj) = ""
                    End If

                End If
                For i = 2 To UBound(_data)
                    If _data(i) <> 0 Then
                        arrHelp(obj) &= Chr((_data(i)))
                        b += 1
                    Else
                        SyncLock (arrNewInfo)
                            arrNewInfo(obj) = True
                            If newInfo Then
                                newInfo = False
                                TimerUpdate = New Threading.Timer(AddressOf OnTimerUpdate, _nnd, 20, 0)
                            End If
                        End SyncLock
                        Exit For
                    End If

                Next i

            End If

        End If
    End Sub

    ''' <summary>
    ''' True while no redraw timer is pending; cleared by the receive handlers and set again when
    ''' the timer fires.
    ''' </summary>
    Private newInfo As Boolean = True
    Private TimerUpdate As System.Threading.Timer
    ''' <summary>
    ''' Runs on a thread-pool thread, so the row update is posted to the control's thread with
    ''' BeginInvoke; if the list was rebound to another node in the meantime, nothing is posted.
    ''' </summary>
    Private Sub OnTimerUpdate(ByVal _nnd As Object)
        If Me.IsDisposed Then Exit Sub
        Try
            If _nnd = myNND Then
                Me.BeginInvoke(New Delegate_Items_UPDATE(AddressOf MyBase_Items_UPDATE), _nnd)
            End If

        Finally
            ' Set in Finally so that a failed post still lets the next completed string schedule a
            ' redraw.
            newInfo = True
        End Try

    End Sub
    Public Delegate Sub Delegate_Items_UPDATE(ByVal _nnd As Byte)
    ''' <summary>
    ''' Rebuilds only the flagged rows as hex number, dash and name, adding the help text when
    ''' remarks are shown. The received name replaces the database mark that ViewList_OBJ put in the
    ''' row.
    ''' </summary>
    Private Sub MyBase_Items_UPDATE(ByVal _nnd As Byte)
        If _nnd = myNND Then
            SyncLock (arrNewInfo)
                ' Selection handling is off while rows are replaced, so rewriting the selected row
                ' does not reinitialize the panels.
                isUpdate = False
                For obj As Byte = 0 To allOBJ - 1
                    If arrNewInfo(obj) Then
                        ' One character of the received name is replaced by another before
                        ' display.
                        arrName(obj) = Replace(arrName(obj), "Є", "э")
                        Items(obj) = byteHEX(obj) & " - " & arrName(obj)
                        If bHelp AndAlso arrHelp(obj) <> Nothing Then
                            Items(obj) += " " & char_slash & " " & arrHelp(obj)
                        End If

                        arrNewInfo(obj) = False
                    End If
                Next

                isUpdate = True
            End SyncLock

        End If
    End Sub

    ''' <summary>
    ''' Opens an object window (frmOBJ) for the selected object, placed next to the windows already
    ''' open so they tile in rows across the screen. Nothing opens when the last press was in the
    ''' check box column or the current object is 128 or more.
    ''' </summary>
    Private Sub CheckedListBox_NND_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        If SelectedIndex <> -1 Then
            Dim panel As Form
            Dim ici As Integer = 0
            Dim prev_icount As Integer = 0
            Dim stop_check As Boolean = False
            Dim ready_check As Boolean = False

            If Not valid_check Then
                ' First pass: lastpos becomes the position of the last open object window, and
                ' firstpos lies one window width left of the first one. When two more widths would
                ' pass the screen's right edge, lastpos moves to the next row, and back to the top
                ' row when it passes the bottom.
                If myOBJ < 128 AndAlso myOBJ >= 0 Then
                    ' '' '' Preparing last position IF NEED
                    For Each panel In Application.OpenForms
                        If panel.Name = "frmOBJ" Then
                            If ici = 0 Then firstpos = New Point(panel.Left - panel.Width - 2 * border_if_need, panel.Top)
                            ici += 1
                            lastpos = New Point(panel.Left, panel.Top)

                            If (lastpos.X + panel.Width * 2) > Screen.PrimaryScreen.WorkingArea.Width Then
                                lastpos.X = firstpos.X
                                lastpos.Y = lastpos.Y + panel.Height + 2 * border_if_need
                                If (lastpos.Y + panel.Height) > Screen.PrimaryScreen.WorkingArea.Height Then
                                    lastpos.Y = firstpos.Y
                                End If

                            End If

                        End If

                    Next panel
                    ' '' '' Prepare First Panel is Ready
                    ici = 0
                    ' A window tagged ready becomes the anchor: both positions move to it, to the
                    ' last such window if there are several.
                    For Each panel In Application.OpenForms
                        If panel.Name = "frmOBJ" AndAlso panel.Tag = "ready" Then
                            lastpos = New Point(panel.Left, panel.Top)
                            firstpos = lastpos
                            ready_check = True

                        End If

                    Next panel
                    ' '' '' Checking Next panel
                    If ready_check Then
                        ' From the anchor, lastpos steps one window width right for each window
                        ' found exactly at lastpos, wrapping rows as above, until a pass finds
                        ' none; the limit of twice the open form count ends the loop even if
                        ' windows keep matching.
                        Do Until stop_check

                            prev_icount = ici

                            For Each panel In Application.OpenForms
                                If panel.Name = "frmOBJ" Then
                                    If panel.Left = lastpos.X And panel.Top = lastpos.Y Then
                                        If (lastpos.X + panel.Width) > Screen.PrimaryScreen.WorkingArea.Width Then
                                            lastpos.X = firstpos.X
                                            lastpos.Y = lastpos.Y + panel.Height + 2 * border_if_need
                                            If (lastpos.Y + panel.Height) > Screen.PrimaryScreen.WorkingArea.Height Then
                                                lastpos.Y = firstpos.Y
                                            End If

                                        End If
                                        lastpos = New Point(lastpos.X + panel.Width + border_if_need * 2, lastpos.Y)
                                        ici += 1
                                    End If

                                End If


                            Next panel

                            If prev_icount = ici Or ici >= (Application.OpenForms.Count * 2) Then
                                stop_check = True
                            End If
                        Loop

                    End If

                    ' The window is created before placement so its own width and height drive the
                    ' final wrap checks; border_if_need is cleared from here on.
                    Dim frm As New frmOBJ(myCAN, myNND, myOBJ, True, True)

                    border_if_need = 0

                    ' ' '  '' Checking last Panel
                    If Me.lastpos.X > Screen.PrimaryScreen.WorkingArea.Width And ready_check Then
                        ' With an anchor, the row only wraps once lastpos is already past the
                        ' right edge.
                        lastpos.X = firstpos.X
                        lastpos.Y = lastpos.Y + frm.Height + 2 * border_if_need
                        If (lastpos.Y + frm.Height) > Screen.PrimaryScreen.WorkingArea.Height Then
                            lastpos.Y = firstpos.Y
                        End If

                    End If
                    '' '  '' Checking last Panel
                    If (lastpos.X + frm.Width * 2) > Screen.PrimaryScreen.WorkingArea.Width And Not ready_check Then
                        lastpos.X = firstpos.X
                        lastpos.Y = lastpos.Y + frm.Height + 2 * border_if_need
                        If (lastpos.Y + frm.Height) > Screen.PrimaryScreen.WorkingArea.Height Then
                            lastpos.Y = firstpos.Y
                        End If

                    End If

                    ' Without an anchor the window goes one width right of lastpos. Example:
                    ' screen width 1920, windows 400 wide, one open at (1200, 50): the first pass
                    ' wraps lastpos to (800, 50 + height), so the new window lands at (1200, 50 +
                    ' height), under the open one.
                    If ready_check Then
                        frm.Left = lastpos.X
                        frm.Top = lastpos.Y

                    Else
                        frm.Left = lastpos.X + frm.Width + border_if_need * 2
                        frm.Top = lastpos.Y

                    End If

                    frm.Show()
                    ' The window takes the mark and help currently shown in the first panel.
                    frm.Mark = ControlOBJ.Mark
                    frm.Help = ControlOBJ.Help

                    ' Remembered so the next window placed without an anchor goes after this one.
                    Me.lastpos.X = frm.Left
                    Me.lastpos.Y = frm.Top

                End If

            End If

        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' Rebuilds every row from the database: hex object number, dash, stored mark and, when remarks
    ''' are shown, the stored remark. Check states come from the filter flag in filter mode;
    ''' otherwise every box starts Indeterminate until WndProc reports the device status. selIndex,
    ''' when given, is reselected afterwards.
    ''' </summary>
    Public Sub ViewList_OBJ(Optional ByVal selIndex As Integer = -1)
        Dim row As XElement
        Dim bFiltr As Boolean
        ContextMenu1.MenuItems.Clear()

        'if a virtual device - set up to 128 objects
        If virtualNND Then
            countOBJ = 128
        Else
            countOBJ = strucMyNND.OBJs
        End If
        Me.Items.Clear()

        ' trap for nonsense, if set on 0 the NND then we should disable controls
        If countOBJ = 0 Then
            ' With no objects the list stays empty and the first panel is disabled; the ItemCheck
            ' handler is not touched on this path.
            ControlOBJ.Enabled = False
            Exit Sub
        End If
        '' ''  main function hoe view block for interface CheckListBox
        Try
            ' ItemCheck is detached while states are set, so filling the list sends no CAN command
            ' and writes nothing to the database. Finally reattaches it even after an error,
            ' leaving exactly one subscription.
            RemoveHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck
            Me.BeginUpdate()
            ' myOBJ serves as the loop counter here and is set to _WARNING afterwards, so after a
            ' rebuild no object counts as current.
            For myOBJ = 0 To countOBJ - 1
                tempstr = byteHEX(myOBJ) & " - "
                ' The filter flag is read per object; an object without a record is unchecked.
                bFiltr = False
                ' Each object scans the whole OBJ table; when several rows match, the last one
                ' supplies the mark, remark and filter flag.
                For Each row In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                    If row.Elements("OBJ_NND").Value = idNND And _
                       row.Elements("OBJ_Number").Value = myOBJ Then

                        ' For a virtual node the list can be longer than the buffers, so they grow
                        ' to hold a stored object.
                        If myOBJ > UBound(arrHelpDB) Then
                            ReDim Preserve arrHelpDB(myOBJ)
                            ReDim Preserve arrHelp(myOBJ)

                        End If
                        arrHelpDB(myOBJ) = row.Element("OBJ_Mark").Value
                        tempstr &= arrHelpDB(myOBJ)

                        If bHelp Then
                            arrHelp(myOBJ) = row.Element("OBJ_Remark").Value
                            If arrHelp(myOBJ).Length > 0 Then
                                tempstr &= " " & char_slash & " " & arrHelp(myOBJ)
                            End If

                        End If
                        bFiltr = CBool(row.Element("OBJ_Filter").Value)

                    End If
                Next

                Me.Items.Add(tempstr, False)
                If bCheckFiltr Then
                    If bFiltr Then
                        Me.SetItemCheckState(Me.Items.Count - 1, CheckState.Checked)
                    Else
                        Me.SetItemCheckState(Me.Items.Count - 1, CheckState.Unchecked)
                    End If

                Else
                    Me.SetItemCheckState(Me.Items.Count - 1, CheckState.Indeterminate)
                End If

            Next

        Catch ex As Exception
        Finally
            Me.EndUpdate()
            AddHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck
        End Try
        myOBJ = _WARNING
        ' after, set last NND as selected
        If selIndex <> -1 Then
            ' A selIndex beyond the new row count raises an error, which is shown to the user
            ' instead of propagating.
            Try
                Me.SelectedIndex = selIndex

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Records whether a left press hit the check box column (x within ItemHeight) and selects the
    ''' row under the pointer, or no row when the press is below the rows. A right press keeps the
    ''' earlier valid_check.
    ''' </summary>
    Private Sub CheckedListBox_OBJ_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim p As New Point(e.X, e.Y)

        Select Case e.Button
            Case MouseButtons.Left
                If e.X > Me.ItemHeight Then
                    valid_check = False
                Else
                    valid_check = True
                End If

            Case MouseButtons.Right

        End Select
        SelectedIndex = Me.IndexFromPoint(p)

    End Sub

    Private Sub CheckedListBox_OBJ_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If valid_check Then

        End If

    End Sub

    'My event
    Private Sub CheckedListBox_OBJ_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        ' Reacts to a user tick. Changes to Indeterminate pass through untouched, and a tick from
        ' a press outside the check box column is undone. In filter mode the flag is stored in the
        ' database and the node record, and ChangeFilterOBJ is raised. Otherwise a CAN event
        ' command turns the status bit given by CheckBitModelOBJ on or off, and WndProc sets the
        ' box when a status message for the object arrives.
        Dim index As Byte
        Dim Check As Boolean
        If e.NewValue <> CheckState.Indeterminate Then
            If Not valid_check Then
                e.NewValue = e.CurrentValue

            Else
                ' The index comes from the selection, which MouseDown moved to the clicked row
                ' before the tick.
                index = sender.SelectedIndex
                ' CBool maps Checked (1) to True and Unchecked (0) to False.
                Check = CBool(e.NewValue)
                If bCheckFiltr Then
                    Dim i As Integer = 0
                    For Each row In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                        If row.Elements("OBJ_NND").Value = idNND And _
                            row.Elements("OBJ_Number").Value = index Then
                            i += 1
                            row.Elements("OBJ_Filter").Value = CStr(Check)
                            ' The file is saved once for each matching row.
                            xdocDB.Save(xdocDBfilename)
                        End If

                    Next

                    ' With no stored row, a new one is appended with an ID one above the last
                    ' row's ID and an empty mark and remark.
                    If i = 0 Then
                        ' '' add to Table_NND new element
                        Dim myNewElem As New XElement("Element", "")  ' new element
                        Dim row As XElement       ' last element
                        row = xdocDB.Element("Table").Element("OBJ").LastNode
                        myNewElem.Add(New XElement("ID_OBJ", CDbl(row.Elements("ID_OBJ").Value) + 1))
                        myNewElem.Add(New XElement("OBJ_NND", idNND))
                        myNewElem.Add(New XElement("OBJ_Number", index))
                        myNewElem.Add(New XElement("OBJ_Mark", ""))
                        myNewElem.Add(New XElement("OBJ_Remark", ""))
                        myNewElem.Add(New XElement("OBJ_Filter", Check))

                        xdocDB.Element("Table").Element("OBJ").Add(myNewElem)

                        xdocDB.Save(xdocDBfilename)

                    End If
                    ' Keeps the node record's filter array in step with the database.
                    arrCAN(myCAN).arrNND(myNND).Filter_OBJ(index) = Check

                    RaiseEvent ChangeFilterOBJ(index)

                Else
                    Try
                        ' Both states use the same call; only the mask on or off code differs.
                        If Check Then
                            SendCanMsg_OBJ(myCAN, messOBJ._Event, myNND, index, myCheckBitModelOBJ, eventOBJ._mask_on, typeOBJ._Status, 0, 0L, 254, 255, 0)
                        Else
                            SendCanMsg_OBJ(myCAN, messOBJ._Event, myNND, index, myCheckBitModelOBJ, eventOBJ._mask_off, typeOBJ._Status, 0, 0L, 254, 255, 0)
                        End If

                    Catch ex As Exception

                    End Try

                End If

            End If

        End If

    End Sub
    Private Sub listOBJ_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        toolTip1.RemoveAll()
    End Sub
    ''' <summary>
    ''' Moves the selection into the panels and the menu. The first panel shows the newly selected
    ''' object, the second the one selected before it, and the third the one before that; each
    ''' panel's previous mark moves down with it. The tooltip shows the buffered name and help, and
    ''' the database supplies the help text. The context menu gets Remove when a stored row exists,
    ''' plus Properties, which opens the object window like a double-click.
    ''' </summary>
    Private Sub CheckedListBox_OBJ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim mesStr As String
        Dim row As XElement
        Dim mycount As Integer
        ContextMenu1.MenuItems.Clear()

        i = SelectedIndex
        ' &HFF means no object yet: the first selection fills the empty history slots with the
        ' same index.
        If myOBJ = &HFF Then myOBJ = i
        If myOBJ2 = &HFF Then
            myOBJ2 = i
            myCAN2 = myCAN
            myNND2 = myNND
        End If
        If myOBJ3 = &HFF Then
            myOBJ3 = i
            myNND3 = myNND2
            myCAN3 = myCAN2
        End If

        ' With no selection, the first panel is reset and disabled and listeners receive _WARNING.
        If i = -1 Then
            myOBJ = _WARNING
            ControlOBJ.Initialize(1, 0, 0)
            ControlOBJ.Enabled = False
            RaiseEvent ChangeSelectOBJ(_WARNING)

            Exit Sub
        Else
            If i <> -1 And Not bCheckFiltr Then
                ' A virtual node lists more objects than the arrays hold, so they grow to the
                ' selected one, as ViewList_OBJ grows them for a stored object.
                If i > UBound(arrName) Then ReDim Preserve arrName(i)
                If i > UBound(arrHelp) Then ReDim Preserve arrHelp(i)
                mesStr = arrName(i) & ""

                If arrHelp(i) <> Nothing Then
                    mesStr &= vbCrLf & "... " & arrHelp(i)
                End If
                toolTip1.SetToolTip(Me, mesStr)

            End If

            ' The history shifts only when a different object is chosen; reselecting the same row
            ' keeps the second and third panels' objects.
            If myOBJ <> i Then
                myNND3 = myNND2
                myCAN3 = myCAN2
                myCAN2 = myCAN
                myNND2 = myNND

                myOBJ3 = myOBJ2
                myOBJ2 = myOBJ
                myOBJ = i
            End If
            ControlOBJ.Initialize(myCAN, myNND, myOBJ)
            ControlOBJ.Enabled = True
            prevMark = ControlOBJ.Mark
            ' Drops the first four characters of the row text and uses the rest as the mark.
            ControlOBJ.Mark = Text.Remove(0, 4)

            ' numofit is counted after these checks, so the second panel is filled from the second
            ' selection on and the third from the third.
            If numofit > 0 Then
                ControlOBJ2.Initialize(myCAN2, myNND2, myOBJ2)
                ControlOBJ2.Enabled = True
                prevMark2 = ControlOBJ2.Mark
                ControlOBJ2.Mark = prevMark

            End If
            If numofit > 1 Then
                ControlOBJ3.Initialize(myCAN3, myNND3, myOBJ3)
                ControlOBJ3.Enabled = True
                ControlOBJ3.Mark = prevMark2

            End If

            numofit += 1

            ' With remarks shown, the row text without its first four characters is sent as a boot
            ' message.
            If isRemark Then
                Raise_evBoot_Message(myCAN, myNND, Strings.Right(Me.SelectedItem.ToString, Len(Me.SelectedItem.ToString) - 4))

            End If
            mycount = 0
            ' Only virtual nodes take the mark from the database, while the help text is always
            ' taken from it; a Remove item is added for each matching row.
            For Each row In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                If row.Elements("OBJ_NND").Value = idNND And _
                        row.Elements("OBJ_Number").Value = myOBJ Then
                    mycount += 1
                    If arrCAN(myCAN).arrNND(myNND).[virtual] Then

                        ControlOBJ.Mark = row.Elements("OBJ_Mark").Value

                    End If

                    ControlOBJ.Help = row.Elements("OBJ_Remark").Value

                    ContextMenu1.MenuItems.Add("Remove", AddressOf OBJ_Remove)

                End If

            Next
            ' Without a stored row the help is cleared, and for a virtual node the mark as well.
            If mycount = 0 Then

                If arrCAN(myCAN).arrNND(myNND).[virtual] Then

                    ControlOBJ.Mark = ""
                End If

                ControlOBJ.Help = ""

            End If
            ' '' add new menu
            ContextMenu1.MenuItems.Add("Properties", AddressOf CheckedListBox_NND_DoubleClick)

            RaiseEvent ChangeSelectOBJ(myOBJ)

        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' After confirmation, with No as the default button, deletes the stored rows of the current
    ''' object in this node, saving after each removal. It then rebuilds the list and reselects the
    ''' same index.
    ''' </summary>
    Private Sub OBJ_Remove(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = "Do you want to continue?"
        Dim t As String = "Remove OBJ"
        Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 _
            Or MsgBoxStyle.Critical
        Dim response As Integer = MsgBox(s, style, t)

        If response = MsgBoxResult.Yes Then ' User chose Yes.

            For Each row In xdocDB.Element("Table").Element("OBJ").Elements("Element")
                If row.Elements("OBJ_NND").Value = idNND And _
                   row.Elements("OBJ_Number").Value = myOBJ Then
                    row.Remove()
                    xdocDB.Save(xdocDBfilename)
                End If

            Next
            ViewList_OBJ(Me.SelectedIndex)

        Else ' User chose No.
        End If

    End Sub

    ''' <summary>
    ''' After the base processing, handles one custom message whose WParam points to an OBJ_STRUCT.
    ''' Outside filter mode, a _CommOBJ status for an existing row of this node sets that row's box
    ''' from the status bits masked with CheckBitModelOBJ. ItemCheck is detached meanwhile, so the
    ''' update sends no command back.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, name:="FullTrust")> Protected Overrides Sub WndProc(ByRef _mess As Message)
        MyBase.WndProc(_mess)
        If _mess.Msg = &H420 Then
            Static cb As New OBJ_STRUCT
            Dim msg As IntPtr = _mess.WParam
            cb = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(msg, GetType(OBJ_STRUCT)), OBJ_STRUCT)

            If Not bCheckFiltr Then
                ' obj_sour + 1 <= Items.Count keeps the index inside the list; only the node is
                ' compared, not the CAN number.
                If cb.obj_sour + 1 <= Items.Count Then
                    If cb.nnd_sour = myNND Then
                        ' '' For CheckedList and listOBJ
                        Select Case cb.mess

                            Case lP_comm._CommOBJ
                                Try
                                    RemoveHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck

                                    ' Any nonzero result of the bitwise And checks the box: status
                                    ' 5 with mask 4 gives 4, checked; status 1 with mask 4 gives
                                    ' 0, unchecked.
                                    If (cb.status And myCheckBitModelOBJ) Then
                                        Me.SetItemCheckState(CInt(cb.obj_sour), CheckState.Checked)
                                    Else
                                        Me.SetItemCheckState(CInt(cb.obj_sour), CheckState.Unchecked)
                                    End If

                                Catch ex As Exception

                                Finally
                                    AddHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck
                                End Try

                        End Select

                    End If

                End If
            End If

        End If

    End Sub

    ReadOnly Property messHandle() As Integer
        Get
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    ReadOnly Property CAN() As Byte
        Get
            CAN = myCAN
        End Get
    End Property
    ReadOnly Property NND() As Byte
        Get
            NND = myNND
        End Get
    End Property
    ReadOnly Property OBJ() As Byte
        Get
            OBJ = myOBJ
        End Get
    End Property
    ''' <summary>
    ''' Changing it does not redraw; rows pick it up on the next ViewList_OBJ or timer redraw.
    ''' </summary>
    Property isRemark() As Boolean
        Get
            isRemark = bHelp
        End Get
        Set(ByVal value As Boolean)
            bHelp = value
        End Set
    End Property
    ''' <summary>
    ''' Attaches or detaches the selection handler. AddHandler does not check for an existing
    ''' subscription, so each True must follow a False, or the handler would run twice per change.
    ''' </summary>
    WriteOnly Property isUpdate() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                AddHandler Me.SelectedIndexChanged, AddressOf CheckedListBox_OBJ_SelectedIndexChanged
            Else
                RemoveHandler Me.SelectedIndexChanged, AddressOf CheckedListBox_OBJ_SelectedIndexChanged

            End If

        End Set
    End Property
    ''' <summary>
    ''' Chooses which status bit the boxes show and command. Setting it resets every box to
    ''' Indeterminate until WndProc reports that bit again, with ItemCheck detached so nothing is
    ''' sent.
    ''' </summary>
    Property CheckBitModelOBJ() As MASK_OBJ_STATUS
        Get
            CheckBitModelOBJ = myCheckBitModelOBJ
        End Get
        Set(ByVal Value As MASK_OBJ_STATUS)
            Dim i As Integer
            myCheckBitModelOBJ = Value

            Try
                RemoveHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck
                Me.BeginUpdate()

                For i = 0 To Me.Items.Count - 1
                    Me.SetItemCheckState(i, CheckState.Indeterminate)
                Next

            Catch ex As Exception

            Finally
                Me.EndUpdate()
                AddHandler ItemCheck, AddressOf CheckedListBox_OBJ_ItemCheck
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Only stores the mode; the boxes keep their old meaning until ViewList_OBJ rebuilds the list.
    ''' </summary>
    Property isCheckFiltr() As Boolean
        Get
            isCheckFiltr = bCheckFiltr
        End Get
        Set(ByVal Value As Boolean)
            bCheckFiltr = Value
        End Set
    End Property

End Class
