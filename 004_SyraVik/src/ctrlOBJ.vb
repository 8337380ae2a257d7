''' <summary>
''' Shows and edits one object of a node on a CAN bus: its status byte, its 16-bit value split into
''' high and low bytes, and up to two cross entries, all kept in the shared clsOBJ model myOBJ.
''' Incoming data arrives as WM_VOBJ_EVENT window messages whose WParam points at an OBJ_STRUCT and
''' whose LParam names the kind. WndProc writes that data into myOBJ and then redraws the status
''' checkboxes, the value editors or the cross list. User edits in those controls leave through
''' SendCanMsg_OBJ; status bit edits do not touch myOBJ.STATUS, so the shown status follows what the
''' node reports back. Initialize must run after construction to bind the control to a
''' CAN/node/object triple, register its window handle with modVOBJ and request the current data.
''' The b_update flag is cleared while code fills controls, so their change handlers do not send
''' those values back out.
''' </summary>
Public Class ctrlOBJ
    'main
    Public Event ev_Close()
    ''' <summary>
    ''' Raised from WndProc when a _Close, _SavePosition, _Disable or _Enable message arrives;
    ''' ev_OnTop and ev_Opacity are raised by the two checkboxes' CheckedChanged handlers, which the
    ''' _OnTop/_OffTop and _Transparent* messages drive by setting Checked.
    ''' </summary>
    Public Event ev_SavePosition()
    Public Event ev_Enable(ByVal _Enable As Boolean)
    Public Event ev_OnTop(ByVal _OnTop As Boolean)
    Public Event ev_Opacity(ByVal _Opacity As Double)

    ''' <summary>
    ''' The model every handler reads and writes: bus, node and object number, registration key,
    ''' status, value with its HVal/LVal bytes, crosses and the status/value models. Initialize
    ''' rebinds it in place through myOBJ.Initialize.
    ''' </summary>
    Friend myOBJ As New clsOBJ(1, 0, 0)
    ''' <summary>
    ''' Shows the object's help text over the name box; set only through the Help property.
    ''' </summary>
    Private toolTip1 As New System.Windows.Forms.ToolTip
    ''' <summary>
    ''' When True, an lP_comm._Close message disposes this control. The isClosing property switches it.
    ''' </summary>
    Private bClosing As Boolean = True 'closing after 'evOBJ_Close'
    ''' <summary>
    ''' Cleared around code that sets control values, so that CheckedChanged and ValueChanged
    ''' handlers that check it do not send a message for a value that came from the node.
    ''' </summary>
    Private b_update As Boolean
    ''' <summary>
    ''' Set when a "BOOT " info message disables the control; the next info message with other text
    ''' clears it, re-enables the control and requests the data again.
    ''' </summary>
    Private b_refresh As Boolean = False
    Private b_VisibleMark As Boolean = True
    ''' <summary>
    ''' Holds the last value passed to MeEnable.
    ''' </summary>
    Private b_Enable As Boolean = False
    ''' <summary>
    ''' Full height taken in the constructor after InitializeAdd has sized the control; VisibleMark
    ''' restores it or subtracts the name box height from it.
    ''' </summary>
    Private myHeight As Integer

    ''' <summary>
    ''' Passed to myOBJ.CrossCount in Initialize; ListBox_Cross_Build shows this many "-- --" rows
    ''' and WndProc writes list rows only for cross slots 0 and 1.
    ''' </summary>
    Private Const MAX_CROSS_COUNT As Integer = 2
    ''' <summary>
    ''' Delegates that let MeEnable, CTRL_RESET and ListBox_Cross_Build re-enter themselves through
    ''' Me.Invoke when called off the UI thread, such as from the CAN info event.
    ''' </summary>
    Delegate Sub MeEnable_SAFE(ByVal _enable As Boolean)
    Delegate Sub CTRL_RESET_SAFE()
    Delegate Sub ListBox_Cross_Build_SAFE(ByVal _refresh As Boolean)

#Region "VALUE"
    ''' <summary>
    ''' Fixed control size applied in InitializeAdd; ME_WIDTH also sets the full trackbar width.
    ''' </summary>
    Const ME_HEIGHT As Integer = 204
    Const ME_WIDTH As Integer = 130
    ''' <summary>
    ''' Scale between a byte and the number an up-down shows: 1 normally, STEP_DELAY for fDEL
    ''' objects. VM_UD_Visible sets it, and the up-down update and send routines multiply and divide
    ''' by it.
    ''' </summary>
    Dim STEP_UD As Integer = 1
    ''' <summary>
    ''' Set in Initialize to 1000 / ClkOBJ of the node, rounded to an Integer; for example a clock
    ''' of 50 gives 20 and a clock of 3 gives 333.
    ''' </summary>
    Dim STEP_DELAY As Integer = 20
#End Region

    'OTHERS
    Private strNameWait As String = ""
    ''' <summary>
    ''' These buffers collect the text of _BitsOBJ, _NameOBJ and _HelpOBJ messages over several
    ''' frames until a frame ends in a zero byte; each is emptied when its text completes and all
    ''' are emptied by an _InfoOBJ message.
    ''' </summary>
    Private strBitsWait As String = ""
    Private strHelpWait As String = ""
    Private strHelp As String = ""
    ''' <summary>
    ''' Either 1 or appOpacity, chosen by ChB_Transparent and passed out through ev_Opacity.
    ''' </summary>
    Private myOpacity As Double = 1 'prozentual

    ''' <summary>
    ''' Parts of the font used by the eight status bit checkboxes; myBitsFont combines them, and
    ''' Initialize replaces the character set with the node's CharSet.
    ''' </summary>
    Private myBitsFont_famalyName As String = "Nina"
    Private myBitsFont_emSize As Single = 8.0F
    Private myBitsFont_style As System.Drawing.FontStyle
    Private myBitsFont_gdiCharSet As Byte = 204

    Private PBLeft As Long
    Private PBTop As Long

    'PUBLIC
    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Runs after InitializeComponent because it adds controls into the group boxes that
        ' InitializeComponent creates.
        InitializeAdd()
        myHeight = Me.Height
        ' The group boxes stay disabled until Initialize binds the control to an object.
        MeEnable(False)
        PictureBox_Finder.AllowDrop = True
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
    End Sub

    ''' <summary>
    ''' Turns on user painting with double buffering, fixes the size, and creates the eight status
    ''' bit checkboxes and every value editor hidden, with layout suspended until all are added.
    ''' </summary>
    Private Sub InitializeAdd()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.SuspendLayout()
        Me.Size = New System.Drawing.Size(ME_WIDTH, ME_HEIGHT)
        Button_State.ForeColor = System.Drawing.Color.DarkGray
        CB_STATUS_INIT()
        VM_INIT()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The old registration is removed with the old CAN, NND, Number and Key before
    ''' myOBJ.Initialize overwrites them; the first call works from the model's starting values (1,
    ''' 0, 0) with no key yet.
    ''' </summary>
    Public Sub Initialize(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte)
        'unregister from schedul and event
        modVOBJ.OBJ_RemoveHandle(myOBJ.CAN, myOBJ.NND, myOBJ.Number, myOBJ.Key)
        'set the new values
        myOBJ.Initialize(_can, _nnd, _obj)
        myOBJ.CrossCount = MAX_CROSS_COUNT
        ' Only a control whose key is still Nothing subscribes to evSyraVik_MessInfo. The key is set
        ' right below, so calling Initialize again never adds a second handler. The Disposed
        ' handler removes this one.
        If myOBJ.Key Is Nothing Then
            AddHandler modStartUp.evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        End If
        'register for schedul and events
        myOBJ.Key = "O|" & Mid(Hex(Now.Ticks), 8, 8)
        System.Threading.Thread.Sleep(1)
        ' Reading Me.Handle creates the window handle if needed; the handle goes into the
        ' collHandler so that modVOBJ can direct WM_VOBJ_EVENT messages for this object to
        ' WndProc.
        myOBJ.Handle = Me.Handle.ToInt32
        Dim coll As New collHandler
        coll.handler = myOBJ.Handle
        modVOBJ.OBJ_AddHandle(myOBJ.CAN, myOBJ.NND, myOBJ.Number, myOBJ.Key, coll)

        ' Puts two "-- --" rows in the cross list and, when the node conditions in
        ' ListBox_Cross_Build hold, requests the value, all crosses and the object info.
        ListBox_Cross_Build(True)
        MeEnable(True)

        Me.Text = modMCS51.byteHEX(_can) & "-#" & modMCS51.byteHEX(_nnd) & "(" & modMCS51.byteHEX(_obj) & ")  "
        PictureBox_Finder.AllowDrop = True
        ' All editors stay hidden until an _InfoOBJ message describes the status and value models.
        CTRL_RESET()


        ' Each of the eight status checkboxes receives its own Font built with the node's
        ' character set.
        myBitsFont_gdiCharSet = modStartUp.arrCAN(myOBJ.CAN).arrNND(myOBJ.NND).CharSet
        For bit As Integer = 0 To 7
            OBJ_CH_BIT(bit).Font = myBitsFont()
        Next
        ' A zero clock takes the Else branch and leaves the step at 1, so no division by zero
        ' occurs.
        If modStartUp.arrCAN(_can).arrNND(_nnd).ClkOBJ Then
            STEP_DELAY = 1000 / modStartUp.arrCAN(_can).arrNND(_nnd).ClkOBJ
        Else
            STEP_DELAY = 1
        End If

        ' Context menus are attached by looking up child controls by name inside the group boxes;
        ' the value menu serves both the value list and the edit box, and the status menu serves
        ' the status box and its up-down.
        GroupBox_OBJ_Value.Controls("ListBox_Value").ContextMenuStrip = ContextMenuStrip_Value
        GroupBox_OBJ_Value.Controls("NumericUpDown_Status").ContextMenuStrip = ContextMenuStrip_Status
        GroupBox_OBJ_ValueEdit.ContextMenuStrip = ContextMenuStrip_Value
        GroupBox_OBJ_Status.ContextMenuStrip = ContextMenuStrip_Status
        GroupBox_OBJ_Status.Refresh()

    End Sub

    ''' <summary>
    ''' Detaches the handlers added to the value editors, stops listening to CAN info messages and
    ''' drops the modVOBJ registration under the current key, so no more messages are routed to the
    ''' disposed window.
    ''' </summary>
    Private Sub ctrlOBJ_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        OBJ_Handlers_Disposed()
        'unregister for events and schedul only
        RemoveHandler modStartUp.evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        modVOBJ.OBJ_RemoveHandle(myOBJ.CAN, myOBJ.NND, myOBJ.Number, myOBJ.Key)
    End Sub
    Public Sub Deinitialize()

    End Sub

    ''' <summary>
    ''' Enables or disables the group boxes and the top buttons, not the control itself; _Disable
    ''' and _Enable messages use Me.Enabled instead. Calls from another thread are marshalled with
    ''' Invoke and wait for the UI thread.
    ''' </summary>
    Private Sub MeEnable(ByVal _enable As Boolean)
        If Me.InvokeRequired Then
            Dim d As New MeEnable_SAFE(AddressOf MeEnable)
            Me.Invoke(d, New Object() {_enable})
        Else
            GroupBox_OBJ_Status.Enabled = _enable
            GroupBox_OBJ_Cross.Enabled = _enable
            GroupBox_OBJ_Value.Enabled = _enable
            GroupBox_OBJ_ValueEdit.Enabled = _enable
            TextBox_OBJ_Name.Enabled = _enable

            ChB_Transparent.Enabled = _enable
            ChB_OnTop.Enabled = _enable
            Button_State.Enabled = _enable

            b_Enable = _enable
        End If
    End Sub
    ''' <summary>
    ''' Hides every value editor and every status bit checkbox, clears the bit labels and the edit
    ''' box title, and resets the up-down step to 1, with b_update off so that hiding raises no
    ''' sends. Marshals itself onto the UI thread like MeEnable.
    ''' </summary>
    Private Sub CTRL_RESET()
        If Me.InvokeRequired Then
            Dim d As New CTRL_RESET_SAFE(AddressOf CTRL_RESET)
            Me.Invoke(d, New Object() {})
        Else

            b_update = False
            STEP_UD = 1
            For cb As Integer = 0 To 7
                OBJ_CBH(cb).Visible = False
                OBJ_CBL(cb).Visible = False
                OBJ_CH_BIT(cb).Visible = False

                OBJ_CH_BIT(cb).Text = ""


            Next
            OBJ_UDH.Visible = False
            OBJ_UDL.Visible = False
            OBJ_PBH.Visible = False
            OBJ_PBL.Visible = False
            OBJ_PBH.Tag = ""
            OBJ_PBH.Tag = ""
            OBJ_TBH.Visible = False
            OBJ_TBL.Visible = False
            GroupBox_OBJ_ValueEdit.Text = ""

            b_update = True
        End If
    End Sub

    ''' <summary>
    ''' Returns a new Font on each call, so every checkbox owns its own instance.
    ''' </summary>
    Private Function myBitsFont() As System.Drawing.Font
        Return New System.Drawing.Font(myBitsFont_famalyName, myBitsFont_emSize, myBitsFont_style, System.Drawing.GraphicsUnit.Point, myBitsFont_gdiCharSet)
    End Function

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this method, so breakpoints inside it are
    ''' needed to follow message handling.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef _mess As System.Windows.Forms.Message)
        Dim tmp As New OBJ_STRUCT
        ' WParam points at an OBJ_STRUCT that is copied out once here, and LParam selects the
        ' event. Messages other than WM_VOBJ_EVENT go straight to the base class.
        If _mess.Msg = WndMsg.WM_VOBJ_EVENT Then
            Dim was As OBJ_STRUCT
            ' PtrToStructure copies the unmanaged OBJ_STRUCT into a managed value, so later
            ' changes to the sender's memory do not affect tmp.
            was = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(_mess.WParam, GetType(OBJ_STRUCT)), OBJ_STRUCT)
            tmp = was

            Select Case _mess.LParam
                Case lP_comm._CommOBJ

                    ' Each event also carries the status, which is stored after the type-specific
                    ' part and redrawn by CB_STATUS_Update, whatever type_val was.
                    Select Case tmp.command
                        Case messOBJ._Event

                            Select Case tmp.type_val
                                Case typeOBJ._Status
                                    myOBJ.isStatus = True
                                    myOBJ.STATUS = tmp.status

                                Case typeOBJ._Cross
                                    myOBJ.isCross = True

                                    ' Every slot number is stored in the model, but only slots 0
                                    ' and 1 have a row in the cross list.
                                    myOBJ.Cross(tmp.num_val) = tmp.val16
                                    If tmp.num_val < 2 Then ListBox_Cross.Items(tmp.num_val) = modMCS51.byteHEX(modMCS51.HByte(tmp.val16)) & " " & modMCS51.byteHEX(modMCS51.Lbyte(tmp.val16))
                                Case typeOBJ._Value
                                    myOBJ.isValue = True
                                    myOBJ.Value = tmp.val16
                                    ' Pushes the new value into whichever editors VM_SHOW made
                                    ' visible, with sends suppressed.
                                    Value_Update()
                            End Select
                            myOBJ.STATUS = tmp.status
                            CB_STATUS_Update()


                    End Select

                ' Applies only to this object's number. It rebuilds the editors from the status
                ' model byte RxD2 and value model byte RxD3. A set bit in RxD4 hides the matching
                ' status checkbox, and a set bit in RxD5 disables it; for example RxD4 = &H0F
                ' hides bits 0 to 3 and shows bits 4 to 7. Any exception is caught and the message
                ' is dropped.
                Case lP_comm._InfoOBJ 'fields
                    If tmp.data(RxID1) = myOBJ.Number Then
                        Try
                            CTRL_RESET()
                            myOBJ.StatusModel_INIT(tmp.data(RxD2))
                            myOBJ.ValueModel_INIT(tmp.data(RxD3))
                            VM_SHOW()
                            For CB As Integer = 0 To 7
                                OBJ_CH_BIT(CB).Visible = CBool((CULng(tmp.data(RxD4)) And CULng(2 ^ CB)) = 0)
                                OBJ_CH_BIT(CB).Enabled = CBool((CULng(tmp.data(RxD5)) And CULng(2 ^ CB)) = 0)
                            Next
                            strBitsWait = ""
                            strNameWait = ""
                            strHelpWait = ""
                        Catch ex As Exception

                        End Try

                    End If

                Case lP_comm._ArrayOBJ
                    ' An Exit Sub in this or the later cases returns before MyBase.WndProc, so a
                    ' WM_VOBJ_EVENT message dropped here never reaches the base class.
                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub

                    ' The first array frame with a recognised format in RxD3 creates a one-element
                    ' array and fixes FormatArray; later frames whose format differs from it are
                    ' dropped.
                    If myOBJ.FormatArray = 0 Then
                        Select Case tmp.data(RxD3)
                            Case FORMAT_IA.FORMAT_IA_WORD, FORMAT_IA.FORMAT_IA_FLT, FORMAT_IA.FORMAT_IA_TEMPERATURE, FORMAT_IA.FORMAT_IA_VOLTAGE, FORMAT_IA.FORMAT_IA_CURRENT, FORMAT_IA.FORMAT_IA_PERCENT, FORMAT_IA.FORMAT_IA_PRESURE, FORMAT_IA.FORMAT_IA_FREQUENCY
                                myOBJ.Array = New Object(0) {}
                                myOBJ.FormatArray = CType(tmp.data(RxD3), FORMAT_IA)
                            Case Else
                                Exit Sub
                        End Select
                    ElseIf myOBJ.FormatArray <> tmp.data(RxD3) Then
                        Exit Sub
                    End If
                    ' Four bytes from RxD4 onward are read in machine byte order: as UInt32 for
                    ' the word and frequency formats, and as Single for the others. VM_TL_Value
                    ' then writes the formatted result into the edit box title.
                    Select Case myOBJ.FormatArray
                        Case FORMAT_IA.FORMAT_IA_WORD
                            myOBJ.Array(0) = CType(System.BitConverter.ToUInt32(tmp.data, RxD4), UInt32)
                        Case FORMAT_IA.FORMAT_IA_FLT
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_TEMPERATURE
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_VOLTAGE
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_PERCENT
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_CURRENT
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_PRESURE
                            myOBJ.Array(0) = CType(System.BitConverter.ToSingle(tmp.data, RxD4), Single)
                        Case FORMAT_IA.FORMAT_IA_FREQUENCY
                            myOBJ.Array(0) = CType(System.BitConverter.ToUInt32(tmp.data, RxD4), UInt32)
                        Case Else
                            Exit Sub
                    End Select
                    VM_TL_Value(myOBJ.Array(0))

                ' RxD2 and RxD3 are the high and low bytes of cross 0; for example &H0A and &H05
                ' store &H0A05 = 2565. Only when RxD1 equals 2 do RxD4 and RxD5 also fill cross 1.
                Case lP_comm._CrossOBJ
                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub
                    myOBJ.isCross = True
                    myOBJ.Cross(0) = (CInt(tmp.data(RxD2)) << 8) + tmp.data(RxD3)
                    ListBox_Cross.Items(0) = modMCS51.byteHEX(tmp.data(RxD2)) & " " & modMCS51.byteHEX(tmp.data(RxD3))

                    If tmp.data(RxD1) = 2 Then
                        myOBJ.Cross(1) = (CInt(tmp.data(RxD4)) << 8) + tmp.data(RxD5)
                        ListBox_Cross.Items(1) = modMCS51.byteHEX(tmp.data(RxD4)) & " " & modMCS51.byteHEX(tmp.data(RxD5))
                    End If

                ' dlc counts the data bytes, so dlc - 1 is the last index. Bytes from RxD2 through
                ' that index are appended as characters, and the text is complete only when the
                ' last byte is zero; frames with no byte at or beyond RxD2 are ignored.
                Case lP_comm._BitsOBJ
                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub
                    Dim dlc As Integer = tmp.dlc - 1

                    If dlc < RxD2 Then Exit Sub
                    For i As Integer = RxD2 To dlc
                        strBitsWait &= Chr(tmp.data(i))
                    Next
                    If tmp.data(dlc) <> 0 Then Exit Sub
                    'last
                    strBitsWait = Replace(strBitsWait, "Є", "э")
                    Dim sBit() As String = strBitsWait.Split(char_def)
                    ' At most eight parts become checkbox labels; extra parts are ignored, and
                    ' missing ones leave the remaining labels as CTRL_RESET left them.
                    For i As Integer = 0 To UBound(sBit)
                        If i = 8 Then Exit For
                        OBJ_CH_BIT(i).Text = sBit(i)

                    Next i
                    strBitsWait = ""
                ' Same framing as the bit labels; the finished text goes to myOBJ.Name only, and
                ' TextBox_OBJ_Name changes only through the Mark property.
                Case lP_comm._NameOBJ
                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub
                    Dim dlc As Integer = tmp.dlc - 1

                    If dlc < RxD2 Then Exit Sub
                    For i As Integer = RxD2 To dlc
                        strNameWait &= Chr(tmp.data(i))
                    Next
                    If tmp.data(dlc) <> 0 Then Exit Sub
                    'last
                    myOBJ.Name = Replace(strNameWait, "Є", "э")
                    strNameWait = ""

                ' Same framing again; the text goes to myOBJ.Help, while the tooltip changes only
                ' through the Help property.
                Case lP_comm._HelpOBJ
                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub
                    Dim dlc As Integer = tmp.dlc - 1

                    If dlc < RxD2 Then Exit Sub
                    For i As Integer = RxD2 To dlc
                        strHelpWait &= Chr(tmp.data(i))
                    Next
                    If tmp.data(dlc) <> 0 Then Exit Sub
                    'last
                    myOBJ.Help = Replace(strHelpWait, "Є", "э")
                    strHelpWait = ""

                Case lP_comm._UserOBJ

                    If tmp.data(RxID1) <> myOBJ.Number Then Exit Sub


                Case lP_comm._SavePosition

                    RaiseEvent ev_SavePosition()

                ' ev_Close is raised whether or not isClosing let the control dispose itself.
                Case lP_comm._Close
                    If bClosing = True Then
                        Me.Dispose()
                    End If
                    RaiseEvent ev_Close()

                ' Setting Checked raises the checkbox's CheckedChanged handler only when the state
                ' actually changes, and that handler in turn raises ev_OnTop or ev_Opacity.
                Case lP_comm._OnTop    'OnTop = Checked
                    ChB_OnTop.Checked = True
                Case lP_comm._OffTop    'OnTop = Unchecked
                    ChB_OnTop.Checked = False
                Case lP_comm._TransparentOn    'Weniger transparent
                    ChB_Transparent.Checked = True
                Case lP_comm._TransparentOff    'Normal
                    ChB_Transparent.Checked = False
                ' Unlike MeEnable, these switch the whole control and let the host react through
                ' ev_Enable.
                Case lP_comm._Disable
                    Me.Enabled = False
                    RaiseEvent ev_Enable(False)
                Case lP_comm._Enable
                    Me.Enabled = True
                    RaiseEvent ev_Enable(True)
            End Select

        End If

        ' Reached by every message that no case above left with Exit Sub, including WM_VOBJ_EVENT
        ' messages handled here.
        MyBase.WndProc(_mess)

    End Sub
    ''' <summary>
    ''' Reacts only to messages for this control's bus and node with this one id, and reads five
    ''' data bytes, so _data needs at least five. A "BOOT " text disables the editors; the first
    ''' later message with other text re-enables them and requests all data again.
    ''' </summary>
    Private Sub evCAN_MessInfo(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _id As Integer, ByRef _data() As Byte)
        If _nnd <> myOBJ.NND Or _can <> myOBJ.CAN Then Exit Sub
        If _id = &H10002000 Then
            If Chr(_data(0)) & Chr(_data(1)) & Chr(_data(2)) & Chr(_data(3)) & Chr(_data(4)) = "BOOT " Then
                MeEnable(False)
                b_refresh = True
            Else
                If b_refresh Then
                    b_refresh = False
                    MeEnable(True)
                    ListBox_Cross_Build(True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the base painting, draws a line from (half the box height, 0) to (width, half the
    ''' height); for a 100 by 40 box that is (20, 0) to (100, 20).
    ''' </summary>
    Private Sub GroupBox_OBJ_Status_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox_OBJ_Status.Paint
        OnPaint(e)
        Dim y As Integer = GroupBox_OBJ_Status.Height / 2
        Dim x As Integer = GroupBox_OBJ_Status.Width
        e.Graphics.DrawLine(mPenDisable, y, 0, x, y)
    End Sub

    ''' <summary>
    ''' Creates the eight status checkboxes in one column, 14 px apart from y = 13, with 4 extra
    ''' pixels before bit 4: tops 13, 27, 41, 55, then 73, 87, 101, 115. The Tag holds the bit
    ''' number for the CheckedChanged handler, and tab indexes come from the shared TabId counter.
    ''' </summary>
    Private Sub CB_STATUS_INIT()
        Dim _cbTop As Integer = CB_STATE_TOP
        For i As Integer = 0 To 7
            If i = 4 Then _cbTop += 4
            OBJ_CH_BIT(i) = New System.Windows.Forms.CheckBox
            With OBJ_CH_BIT(i)
                .SuspendLayout()
                .Visible = False
                .Size = New System.Drawing.Size(CB_STATE_WIDTH, CB_SIZE)
                .Location = New System.Drawing.Point(CB_LEFT, _cbTop)
                .FlatStyle = FlatStyle.System

                .Margin = New Padding(0)
                .Name = "CheckBox_H" & i
                .Font = myBitsFont()

                .ThreeState = False
                .TabIndex = TabId
                .Tag = i 'myTAG
                .SendToBack()
                TabId += 1 'myTAG
                AddHandler OBJ_CH_BIT(i).CheckedChanged, AddressOf Me.OBJ_CH_BIT_CheckedChanged
                .ResumeLayout(False)
            End With
            GroupBox_OBJ_Status.Controls.Add(Me.OBJ_CH_BIT(i))
            _cbTop += CB_SIZE
        Next
    End Sub

    ''' <summary>
    ''' Mirrors STATUS onto the checkboxes with b_update off, so their handlers send nothing.
    ''' Button_State shows bit 2 and turns red when bits 2 and 3 differ.
    ''' </summary>
    Public Sub CB_STATUS_Update()
        b_update = False
        OBJ_CH_BIT(0).Checked = (myOBJ.STATUS And 1) <> 0
        OBJ_CH_BIT(1).Checked = (myOBJ.STATUS And 2) <> 0
        OBJ_CH_BIT(2).Checked = (myOBJ.STATUS And 4) <> 0
        OBJ_CH_BIT(3).Checked = (myOBJ.STATUS And 8) <> 0
        OBJ_CH_BIT(4).Checked = (myOBJ.STATUS And 16) <> 0
        OBJ_CH_BIT(5).Checked = (myOBJ.STATUS And 32) <> 0
        OBJ_CH_BIT(6).Checked = (myOBJ.STATUS And 64) <> 0
        OBJ_CH_BIT(7).Checked = (myOBJ.STATUS And 128) <> 0
        Button_State.Checked = OBJ_CH_BIT(2).Checked
        If OBJ_CH_BIT(2).Checked Xor OBJ_CH_BIT(3).Checked Then
            Button_State.ForeColor = System.Drawing.Color.Red
        Else
            Button_State.ForeColor = System.Drawing.Color.DarkGray
        End If
        Dim x As Byte = myOBJ.STATUS
        NumericUpDown_Status.Minimum = x And 15
        ' The up-down keeps the low nibble as its minimum and 240 above it as its maximum, so
        ' every value with that low nibble fits; for example status &H35 gives a range of 5 to 245
        ' with value 53.
        NumericUpDown_Status.Maximum = NumericUpDown_Status.Minimum + 240L
        NumericUpDown_Status.Value = x
        b_update = True
    End Sub

    Private Sub NumericUpDown_Status_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown_Status.MouseDown
        GroupBox_OBJ_Status.Focus()
    End Sub
    Private Sub NumericUpDown_Status_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown_Status.MouseUp
        GroupBox_OBJ_Status.Focus()
    End Sub
    ''' <summary>
    ''' Acts only on user changes; the new byte goes into myOBJ.STATUS before OBJstatusUpdate sends
    ''' it.
    ''' </summary>
    Private Sub NumericUpDown_Status_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown_Status.ValueChanged
        If b_update Then
            myOBJ.STATUS = NumericUpDown_Status.Value
            GroupBox_OBJ_Status.Focus()
            OBJstatusUpdate(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Re-centres the up-down range on the new low nibble and sends the whole status byte as new
    ''' status data.
    ''' </summary>
    Private Sub OBJstatusUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        If b_update = False Then Exit Sub
        Dim x As Byte = myOBJ.STATUS
        NumericUpDown_Status.Minimum = x And 15
        NumericUpDown_Status.Maximum = NumericUpDown_Status.Minimum + 240L
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Status, 0, x)
    End Sub

    ''' <summary>
    ''' Builds the status with the clicked bit set or cleared and sends it without changing
    ''' myOBJ.STATUS; the checkboxes are rewritten when the node's status event returns. For
    ''' example, status &amp;H05 with bit 1 checked sends &amp;H07.
    ''' </summary>
    Private Sub OBJ_CH_BIT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If b_update = False Then Exit Sub
        Dim bit As Integer = CType(sender.tag, Integer)
        Dim _obj As Byte = myOBJ.STATUS
        If OBJ_CH_BIT(bit).Checked Then
            _obj = myOBJ.STATUS Or 2 ^ bit
        Else
            _obj = myOBJ.STATUS And Not (2 ^ bit)
        End If
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Status, 0, _obj)
    End Sub

    ''' <summary>
    ''' Creates the checkbox, up-down, picture box and trackbar editors once, hidden, with sends
    ''' suppressed; VM_SHOW later picks which ones to show.
    ''' </summary>
    Private Sub VM_INIT()
        b_update = False
        VM_CB_Init()
        VM_UD_Init()
        VM_PB_Init()
        VM_TB_Init()
        b_update = True
    End Sub
    ''' <summary>
    ''' Does nothing while the status model function is 0. Without _Unit, bits 2 and 3 of _Control
    ''' pick the high-byte editor and _Control And _TB picks the low one; for example _Control = 9
    ''' gives 9 And 12 = 8, 8 / 4 = 2 for the high byte. With _Unit, one low editor shows the whole
    ''' value, and only when _Control is at most _TB.
    ''' </summary>
    Private Sub VM_SHOW()
        If myOBJ.StatusModel._Func = 0 Then Exit Sub
        b_update = False
        If myOBJ.ValueModel._Unit = False Then
            VM_HighBasicControl(CType(CInt(myOBJ.ValueModel._Control And 12) / 4, OBJ_VM_Control))
            VM_LowBasicControl(CType(myOBJ.ValueModel._Control And OBJ_VM_Control._TB, OBJ_VM_Control))
        Else 'ValueModel._Unit = True
            If myOBJ.ValueModel._Control <= OBJ_VM_Control._TB Then
                VM_LowBasicControl(CType(myOBJ.ValueModel._Control, OBJ_VM_Control))
            End If
        End If
        '////////////////////////////////////////////////////////////
        Select Case myOBJ.StatusModel._Func
            Case OBJ_SM_Func.fDEL
                GroupBox_OBJ_ValueEdit.Text = "delay front/edge (ms)"
            Case OBJ_SM_Func.fDEF
                GroupBox_OBJ_ValueEdit.Text = "value view/edit"

            Case OBJ_SM_Func.fDAC
                GroupBox_OBJ_ValueEdit.Text = "DAC value"
                ' Runs after VM_LowBasicControl, so for DAC objects this maximum replaces the
                ' range VM_TBL_Visible gave the low trackbar; for example a 10-bit DAC gives 2^10
                ' - 1 = 1023.
                OBJ_TBL.Maximum = 2 ^ modStartUp.arrCAN(myOBJ.CAN).arrNND(myOBJ.NND).DAC_bit - 1
            Case OBJ_SM_Func.fADC
                GroupBox_OBJ_ValueEdit.Text = "ADC value "
            Case OBJ_SM_Func.fCNT
                GroupBox_OBJ_ValueEdit.Text = "PWM/CNT value "
        End Select
        b_update = True
    End Sub
    ''' <summary>
    ''' Maps an editor kind to the routine that positions and shows it for the high byte;
    ''' VM_LowBasicControl does the same for the low byte or the whole value.
    ''' </summary>
    Private Sub VM_HighBasicControl(ByVal _control As OBJ_VM_Control)
        Select Case _control
            Case OBJ_VM_Control._CB
                VM_CBH_Visible()
            Case OBJ_VM_Control._UD
                VM_UD_Visible(OBJ_UDH)
            Case OBJ_VM_Control._PB
                VM_PBH_Visible()
            Case OBJ_VM_Control._TB
                VM_TBH_Visible()
        End Select
    End Sub
    Private Sub VM_LowBasicControl(ByVal _control As OBJ_VM_Control)
        Select Case _control
            Case OBJ_VM_Control._CB
                VM_CBL_Visible()
            Case OBJ_VM_Control._UD
                VM_UD_Visible(OBJ_UDL)
            Case OBJ_VM_Control._PB
                VM_PBL_Visible()
            Case OBJ_VM_Control._TB
                VM_TBL_Visible()
        End Select
    End Sub
    ''' <summary>
    ''' Detaches the up-down, high checkbox, picture box and trackbar handlers that the VM_*_Init
    ''' routines attached.
    ''' </summary>
    Private Sub OBJ_Handlers_Disposed()
        RemoveHandler OBJ_UDH.ValueChanged, AddressOf OBJ_UDH_ValueChanged
        RemoveHandler OBJ_UDL.ValueChanged, AddressOf OBJ_UDL_ValueChanged
        RemoveHandler OBJ_UDH.MouseDown, AddressOf OBJ_TB_Focus
        RemoveHandler OBJ_UDL.MouseDown, AddressOf OBJ_TB_Focus
        RemoveHandler OBJ_UDH.MouseUp, AddressOf OBJ_TB_Focus
        RemoveHandler OBJ_UDL.MouseUp, AddressOf OBJ_TB_Focus
        For CBH As Integer = 0 To 7
            RemoveHandler OBJ_CBH(CBH).CheckedChanged, AddressOf OBJ_CBH_CheckedChanged
        Next
        RemoveHandler OBJ_PBH.Paint, AddressOf PB_Paint
        RemoveHandler OBJ_PBL.Paint, AddressOf PB_Paint
        RemoveHandler OBJ_TBH.ValueChanged, AddressOf OBJ_TBH_ValueChanged
        RemoveHandler OBJ_TBL.ValueChanged, AddressOf OBJ_TBL_ValueChanged

    End Sub

    ''' <summary>
    ''' Creates eight high and eight low 14 px checkboxes; the Tag holds the bit number. They are
    ''' positioned and shown later by VM_CBH_Visible and VM_CBL_Visible. Tab indexes continue from
    ''' the status checkboxes, alternating high and low.
    ''' </summary>
    Private Sub VM_CB_Init()
        For CB As Integer = 0 To 7
            OBJ_CBH(CB) = New System.Windows.Forms.CheckBox
            OBJ_CBL(CB) = New System.Windows.Forms.CheckBox
            With OBJ_CBH(CB)
                .SuspendLayout()
                .FlatStyle = FlatStyle.System

                .Margin = New Padding(0)
                .Name = "CheckBox_H" & CB
                .Size = New System.Drawing.Size(CB_SIZE, CB_SIZE)

                .ThreeState = False
                .TabIndex = TabId
                .Tag = CB 'myTAG
                .Visible = False
                .BringToFront()
                TabId += 1 'myTAG
                AddHandler OBJ_CBH(CB).CheckedChanged, AddressOf OBJ_CBH_CheckedChanged


                Me.GroupBox_OBJ_ValueEdit.Controls.Add(Me.OBJ_CBH(CB))
                .ResumeLayout(False)
            End With


            With OBJ_CBL(CB)
                .SuspendLayout()
                .FlatStyle = FlatStyle.System
                .Margin = New Padding(0)
                .Name = "CheckBox_L" & CB
                .Size = New System.Drawing.Size(CB_SIZE, CB_SIZE)

                .ThreeState = False
                .TabIndex = TabId
                .Tag = CB 'myTAG
                .Visible = False
                .BringToFront()
                TabId += 1 'myTAG
                AddHandler OBJ_CBL(CB).CheckedChanged, AddressOf OBJ_CBL_CheckedChanged

                Me.GroupBox_OBJ_ValueEdit.Controls.Add(Me.OBJ_CBL(CB))

                .ResumeLayout(False)
            End With

        Next
    End Sub
    ''' <summary>
    ''' The Tag gives the bit mask, for example Tag 3 gives 8, which CheckBoxes_ValueEdit_Check
    ''' moves into the high byte of myOBJ.Value. OBJ_ValueUpdate sends the result only while
    ''' b_update is set.
    ''' </summary>
    Private Sub OBJ_CBH_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmp As Byte = 2 ^ sender.tag 'var
        CheckBoxes_ValueEdit_Check(tmp, True, sender.Checked)
        OBJ_ValueUpdate()
    End Sub

    Private Sub OBJ_CBL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmp As Byte = 2 ^ sender.tag 'var
        CheckBoxes_ValueEdit_Check(tmp, False, sender.Checked)
        OBJ_ValueUpdate()
    End Sub
    ''' <summary>
    ''' Lays out bit 7 first, 14 px apart. In the flat layout one row at y = 14 runs from x = 8 (bit
    ''' 7) to x = 106 (bit 0). In the vertical layout bits 7 to 4 sit at x = 8 to 50 on y = 14, and
    ''' bits 3 to 0 wrap to the same columns on y = 28. The local CB_LEFT and CB_TOP hide the class
    ''' constants.
    ''' </summary>
    Private Sub VM_CBH_Visible()
        Dim CB_LEFT As Integer = 8
        Dim CB_TOP As Integer = 14
        For CB As Integer = 7 To 0 Step -1
            If CB = 3 And myOBJ.ValueModel._Vertical = True Then
                CB_LEFT = 8
                CB_TOP = 28
            End If
            OBJ_CBH(CB).Location = New System.Drawing.Point(CB_LEFT, CB_TOP)
            OBJ_CBH(CB).Visible = True
            OBJ_CBH(CB).Enabled = Not myOBJ.StatusModel._LockHighValue
            CB_LEFT += 14
        Next


    End Sub
    ''' <summary>
    ''' Vertical layout puts the low byte in the right-hand columns, with bits 7 to 4 at x = 64 to
    ''' 106 on y = 14 and bits 3 to 0 below on y = 28. The flat layout is a single row on y = 28
    ''' from x = 8.
    ''' </summary>
    Private Sub VM_CBL_Visible()
        Dim CB_LEFT, CB_TOP As Integer
        If myOBJ.ValueModel._Vertical Then
            CB_LEFT = 64
            CB_TOP = 14
        Else
            CB_LEFT = 8
            CB_TOP = 28
        End If
        For CB As Integer = 7 To 0 Step -1
            If CB = 3 And myOBJ.ValueModel._Vertical = True Then
                CB_LEFT = 64
                CB_TOP = 28
            End If
            OBJ_CBL(CB).Location = New System.Drawing.Point(CB_LEFT, CB_TOP)
            OBJ_CBL(CB).Visible = True
            OBJ_CBL(CB).Enabled = Not myOBJ.StatusModel._LockLowValue
            CB_LEFT += 14
        Next
    End Sub

    ''' <summary>
    ''' Sets each checkbox from HVal or LVal. The CheckedChanged handlers still rewrite myOBJ.Value
    ''' with the same bits, but they do not send while Value_Update holds b_update off.
    ''' </summary>
    Private Sub VM_CBH_Update()
        For CB As Integer = 0 To 7
            OBJ_CBH(CB).Checked = CBool((myOBJ.HVal And CInt(2 ^ CB)) <> 0)
        Next
    End Sub
    Private Sub VM_CBL_Update()
        For CB As Integer = 0 To 7
            OBJ_CBL(CB).Checked = CBool((myOBJ.LVal And CInt(2 ^ CB)) <> 0)
        Next
    End Sub
    ''' <summary>
    ''' The mask goes to the high byte when _h is set, then is ORed in or cleared from the full
    ''' value. For example, value &amp;H1203 with high mask 4 checked becomes &amp;H1603, and low
    ''' mask 1 unchecked turns &amp;H1203 into &amp;H1202.
    ''' </summary>
    Private Sub CheckBoxes_ValueEdit_Check(ByVal _mask As Byte, ByVal _h As Boolean, ByVal _check As Boolean)
        Dim tmp As Integer = 0     'var   --> new value high
        tmp = _mask
        If _h Then tmp *= 256           'solve --> 0 or 256
        If _check Then
            tmp = myOBJ.Value Or tmp      'solve --> new value low or low+0 or low+256
        Else
            tmp = myOBJ.Value And Not tmp      'solve --> new value low
        End If

        myOBJ.Value = tmp
    End Sub

    ''' <summary>
    ''' Both bar picture boxes are drawn by PB_Paint, which uses the Tag to tell the high bar from
    ''' the low one.
    ''' </summary>
    Private Sub VM_PB_Init()
        OBJ_PBH = New System.Windows.Forms.PictureBox
        OBJ_PBL = New System.Windows.Forms.PictureBox
        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_PBH)
        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_PBL)
        OBJ_PBH.Visible = False
        OBJ_PBL.Visible = False
        OBJ_PBH.Tag = ""
        OBJ_PBH.Tag = ""
        AddHandler OBJ_PBH.Paint, AddressOf PB_Paint
        AddHandler OBJ_PBL.Paint, AddressOf PB_Paint
    End Sub
    ''' <summary>
    ''' The high bar is scaled to 0 to 255. In the vertical layout it fills the left half at full
    ''' height; in the flat layout it spans the full width in the upper strip. The "H" tag selects
    ''' HVal in PB_Paint.
    ''' </summary>
    Private Sub VM_PBH_Visible()
        PBH_MAX = 255
        If myOBJ.ValueModel._Vertical Then
            OBJ_PBH.Left = PB_L_HIGH : OBJ_PBH.Top = PB_T_HIGH 'high
            OBJ_PBH.Height = PB_H_FULL : OBJ_PBH.Width = PB_W_HALF 'high

        Else
            OBJ_PBH.Left = PB_L_HIGH : OBJ_PBH.Top = PB_T_HIGH 'high
            OBJ_PBH.Height = PB_H_HALF : OBJ_PBH.Width = PB_W_FULL 'high
        End If
        OBJ_PBH.Tag = "H"
        OBJ_PBH.Refresh()
        OBJ_PBH.Visible = True

    End Sub
    ''' <summary>
    ''' Picks the bar scale: with _Unit, DAC and ADC objects use 4095 when status bit 5 is set and
    ''' 1023 otherwise, and other functions use 65535; without _Unit the low byte uses 255. The
    ''' status bit is read only here, so a later status change keeps the old scale until the editor
    ''' is shown again.
    ''' </summary>
    Private Sub VM_PBL_Visible()
        If myOBJ.ValueModel._Unit Then
            Select Case myOBJ.StatusModel._Func
                Case OBJ_SM_Func.fDAC, OBJ_SM_Func.fADC
                    If (myOBJ.STATUS And 2 ^ 5) Then
                        PBL_MAX = 4095 '12bit
                    Else
                        PBL_MAX = 1023 '10bit
                    End If
                Case Else
                    PBL_MAX = 2 ^ ((16 / 16) * 16) - 1 'Value 0...65535
            End Select
        Else
            PBL_MAX = 2 ^ ((8 / 8) * 8) - 1 'HL-value 0...255
        End If
        If myOBJ.ValueModel._Vertical Then
            OBJ_PBL.Left = PB_L__LOW : OBJ_PBL.Top = PB_T_HIGH 'low
            OBJ_PBL.Height = PB_H_FULL : OBJ_PBL.Width = PB_W_HALF 'low
        Else
            OBJ_PBL.Left = PB_L_HIGH : OBJ_PBL.Top = PB_T__LOW 'low
            OBJ_PBL.Height = PB_H_HALF : OBJ_PBL.Width = PB_W_FULL 'low
        End If
        OBJ_PBL.Tag = "L"
        OBJ_PBL.Refresh()
        OBJ_PBL.Visible = True
    End Sub
    ''' <summary>
    ''' Only repaints the bars; PB_Paint reads the current value from myOBJ.
    ''' </summary>
    Private Sub VM_PBH_Update()
        OBJ_PBH.Refresh()
    End Sub
    Private Sub VM_PBL_Update()
        OBJ_PBL.Refresh()
    End Sub
    ''' <summary>
    ''' Draws a bar of length max * value / scale, where max is the inner length along the bar's
    ''' direction. For example, a flat low bar 111 px wide has width 110 and max 109, so LVal 128 on
    ''' scale 255 gives 54.7, which rounds to 55 px. A picture box with any other tag is left
    ''' unpainted.
    ''' </summary>
    Private Sub PB_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim width As Integer = sender.Width - 1 'picturebox_width
        Dim height As Integer = sender.Height - 1 'picturebox_height

        Dim max As Integer = IIf(myOBJ.ValueModel._Vertical, height - 1, width - 1)

        'raw values
        Dim barLen As Integer
        Dim bEnabled As Boolean = False


        If sender.tag = "H" Then
            barLen = max * myOBJ.HVal / PBH_MAX
            bEnabled = Not myOBJ.StatusModel._LockHighValue
        ElseIf sender.tag = "L" Then
            bEnabled = Not myOBJ.StatusModel._LockLowValue
            If myOBJ.ValueModel._Unit Then
                barLen = max * myOBJ.Value / PBL_MAX
            Else
                barLen = max * myOBJ.LVal / PBL_MAX
            End If

        Else
            Exit Sub
        End If
        'first final values
        OnPaint(e)
        Dim myPen As System.Drawing.Pen
        Dim _clr As System.Drawing.Color 'var
        If bEnabled = True Then
            myPen = mPenEnable
            _clr = mColorEnable
        Else
            myPen = mPenDisable
            _clr = mColorDisable
        End If

        ' Clears the whole box in the window colour, then fills the bar upward from the bottom in
        ' the vertical layout or rightward from the left edge in the flat one, and frames it.
        ' Locked bytes are drawn in grey.
        Dim rect As New Rectangle(0, 0, sender.Width, sender.Height)
        Dim fillBrush As New System.Drawing.SolidBrush(mColorBack)
        e.Graphics.FillRectangle(fillBrush, rect)

        If myOBJ.ValueModel._Vertical Then
            rect = New Rectangle(1, height - barLen, width, height)
        Else
            rect = New Rectangle(1, 1, barLen, height)
        End If

        fillBrush = New System.Drawing.SolidBrush(_clr)
        e.Graphics.FillRectangle(fillBrush, rect)
        e.Graphics.DrawLine(myPen, 0, 0, width, 0)
        e.Graphics.DrawLine(myPen, 0, 0, 0, height)
        e.Graphics.DrawLine(myPen, 0, height, width, height)
        e.Graphics.DrawLine(myPen, width, 0, width, height)
    End Sub

    ''' <summary>
    ''' The trackbars write the model directly in their ValueChanged handlers; the update routines
    ''' detach those handlers while they set Value from the model.
    ''' </summary>
    Private Sub VM_TB_Init()
        OBJ_TBH = New System.Windows.Forms.TrackBar
        OBJ_TBL = New System.Windows.Forms.TrackBar

        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_TBH)
        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_TBL)
        OBJ_TBH.Visible = False
        OBJ_TBL.Visible = False
        OBJ_TBH.Name = "OBJ_TBH"
        OBJ_TBL.Name = "OBJ_TBL"
        AddHandler OBJ_TBH.ValueChanged, AddressOf OBJ_TBH_ValueChanged
        AddHandler OBJ_TBL.ValueChanged, AddressOf OBJ_TBL_ValueChanged
    End Sub
    ''' <summary>
    ''' The high trackbar covers 0 to 255. Tick spacing and large step are the maximum divided by 16
    ''' and 256, so 255 gives a tick every 16 and a large step of 1. Vertical layout uses the left
    ''' half with ticks below; the flat layout is full width, 2 px taller, with ticks above.
    ''' </summary>
    Private Sub VM_TBH_Visible()

        OBJ_TBH.AutoSize = False
        OBJ_TBH.SetRange(0, TBH_MAX)
        OBJ_TBH.Orientation = Windows.Forms.Orientation.Horizontal
        If myOBJ.ValueModel._Vertical Then
            OBJ_TBH.Left = TB_L_HIGH
            OBJ_TBH.Top = TB____TOP + 1
            OBJ_TBH.Height = TB_HEIGHT
            OBJ_TBH.Width = TB_W_HALF 'high
            OBJ_TBH.TickStyle = Windows.Forms.TickStyle.BottomRight
        Else
            OBJ_TBH.Left = TB_L_HIGH
            OBJ_TBH.Top = TB____TOP - 1
            OBJ_TBH.Height = TB_HEIGHT + 2
            OBJ_TBH.Width = TB_W_FULL 'high

            OBJ_TBH.TickStyle = Windows.Forms.TickStyle.TopLeft
        End If

        OBJ_TBH.TickFrequency = OBJ_TBH.Maximum / 2 ^ 4 'per 16
        OBJ_TBH.LargeChange = OBJ_TBH.Maximum / 2 ^ 8 'per 256
        OBJ_TBH.SmallChange = 1 'per 256
        OBJ_TBH.SendToBack()
        OBJ_TBH.Enabled = Not myOBJ.StatusModel._LockHighValue
        OBJ_TBH.Visible = True
    End Sub
    ''' <summary>
    ''' Uses the same scale rules as the low bar. For example 4095 gives ticks every 256 and a large
    ''' step of 16. In the flat layout a whole-value trackbar takes the high trackbar's position and
    ''' style; a low-byte one sits 2 px lower with ticks below.
    ''' </summary>
    Private Sub VM_TBL_Visible()

        If myOBJ.ValueModel._Unit Then

            Select Case myOBJ.StatusModel._Func
                Case OBJ_SM_Func.fDAC, OBJ_SM_Func.fADC
                    If (myOBJ.STATUS And 2 ^ 5) Then
                        TBL_MAX = 4095 '12bit
                    Else
                        TBL_MAX = 1023 '10bit
                    End If
                Case Else
                    TBL_MAX = 2 ^ ((16 / 16) * 16) - 1 'Value 0...65535
            End Select
            'Value high&low
        Else
            TBL_MAX = 2 ^ ((8 / 8) * 8) - 1 'HL-value 0...255
        End If
        OBJ_TBL.AutoSize = False
        OBJ_TBL.SetRange(0, TBL_MAX)
        OBJ_TBL.Orientation = Windows.Forms.Orientation.Horizontal
        If myOBJ.ValueModel._Vertical Then
            OBJ_TBL.Left = TB_L__LOW
            OBJ_TBL.Top = TB____TOP + 1
            OBJ_TBL.Height = TB_HEIGHT
            OBJ_TBL.Width = TB_W_HALF 'low
            OBJ_TBL.TickStyle = TickStyle.BottomRight
        Else
            OBJ_TBL.Left = TB_L_HIGH
            OBJ_TBL.Width = TB_W_FULL

            If myOBJ.ValueModel._Unit Then
                OBJ_TBL.Top = TB____TOP - 1
                OBJ_TBL.Height = TB_HEIGHT + 2
                OBJ_TBL.TickStyle = TickStyle.TopLeft
            Else
                OBJ_TBL.Top = TB____TOP + 1
                OBJ_TBL.Height = TB_HEIGHT
                OBJ_TBL.TickStyle = TickStyle.BottomRight
            End If

        End If


        OBJ_TBL.TickFrequency = OBJ_TBL.Maximum / 2 ^ 4 'per 16
        OBJ_TBL.LargeChange = OBJ_TBL.Maximum / 2 ^ 8 'per 256
        OBJ_TBL.SmallChange = 1 'per 256
        OBJ_TBL.SendToBack()
        OBJ_TBL.Enabled = Not myOBJ.StatusModel._LockLowValue
        OBJ_TBL.Visible = True
    End Sub
    ''' <summary>
    ''' The handler is detached while Value is set, so loading HVal from the node does not write it
    ''' back and send it.
    ''' </summary>
    Private Sub VM_TBH_Update()
        RemoveHandler OBJ_TBH.ValueChanged, AddressOf OBJ_TBH_ValueChanged
        OBJ_TBH.Value = CInt(myOBJ.HVal)
        AddHandler OBJ_TBH.ValueChanged, AddressOf OBJ_TBH_ValueChanged
    End Sub
    ''' <summary>
    ''' The maximum grows to take a value larger than the current range, since a TrackBar refuses
    ''' values outside its range; for example a range of 1023 receiving 2000 becomes 0 to 2000.
    ''' </summary>
    Private Sub VM_TBL_Update()
        RemoveHandler OBJ_TBL.ValueChanged, AddressOf OBJ_TBL_ValueChanged
        Dim val As Integer
        If myOBJ.ValueModel._Unit Then
            val = myOBJ.Value
        Else
            val = myOBJ.LVal
        End If
        If val > OBJ_TBL.Maximum Then
            OBJ_TBL.Maximum = val
        End If
        OBJ_TBL.Value = val
        AddHandler OBJ_TBL.ValueChanged, AddressOf OBJ_TBL_ValueChanged
    End Sub
    ''' <summary>
    ''' Writes HVal, then forces b_update on so that the user's move is always sent; loads from the
    ''' model avoid this handler by detaching it.
    ''' </summary>
    Private Sub OBJ_TBH_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        myOBJ.HVal = OBJ_TBH.Value
        b_update = True
        OBJ_ValueUpdate()

    End Sub
    ''' <summary>
    ''' Writes the whole value with _Unit or only LVal without it, then sends the full value the
    ''' same way as the high trackbar.
    ''' </summary>
    Private Sub OBJ_TBL_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If myOBJ.ValueModel._Unit Then
            myOBJ.Value = OBJ_TBL.Value
        Else
            myOBJ.LVal = OBJ_TBL.Value
        End If
        b_update = True
        OBJ_ValueUpdate()
    End Sub

    ''' <summary>
    ''' Mouse down and up on either up-down move focus to the edit group box.
    ''' </summary>
    Private Sub VM_UD_Init()
        OBJ_UDH = New System.Windows.Forms.NumericUpDown
        OBJ_UDL = New System.Windows.Forms.NumericUpDown

        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_UDH)
        GroupBox_OBJ_ValueEdit.Controls.Add(OBJ_UDL)
        OBJ_UDH.Visible = False
        OBJ_UDL.Visible = False
        OBJ_UDH.Name = "OBJ_UDH"
        OBJ_UDL.Name = "OBJ_UDL"

        AddHandler OBJ_UDH.ValueChanged, AddressOf OBJ_UDH_ValueChanged
        AddHandler OBJ_UDL.ValueChanged, AddressOf OBJ_UDL_ValueChanged
        AddHandler OBJ_UDH.MouseDown, AddressOf OBJ_TB_Focus
        AddHandler OBJ_UDL.MouseDown, AddressOf OBJ_TB_Focus
        AddHandler OBJ_UDH.MouseUp, AddressOf OBJ_TB_Focus
        AddHandler OBJ_UDL.MouseUp, AddressOf OBJ_TB_Focus

    End Sub
    ''' <summary>
    ''' Shows nothing in the flat layout, so up-downs appear only in the vertical one. The range is
    ''' 0 to 255 times the step, with that step as increment, so the shown number is the byte times
    ''' the step; for example an fDEL object with STEP_DELAY 20 shows 0 to 5100 in steps of 20.
    ''' Typing is blocked, and the display is hex unless _Decimal is set.
    ''' </summary>
    Private Sub VM_UD_Visible(ByRef _UD As System.Windows.Forms.NumericUpDown)
        If myOBJ.ValueModel._Vertical = False Then Exit Sub
        _UD.AutoSize = False
        _UD.Hexadecimal = Not (myOBJ.ValueModel._Decimal)

        If myOBJ.StatusModel._Func = OBJ_SM_Func.fDEL Then
            ' STEP_UD is shared by both up-downs and by their update and send routines, so the
            ' last up-down shown decides the scale for both.
            STEP_UD = STEP_DELAY
        Else
            STEP_UD = 1
        End If
        _UD.Increment = STEP_UD
        _UD.Minimum = 0
        _UD.Maximum = 255 * STEP_UD
        _UD.ReadOnly = True
        _UD.TextAlign = HorizontalAlignment.Right

        _UD.Top = UD____TOP
        If _UD.Name = "OBJ_UDL" Then
            _UD.Left = UD_L_LEFT
            _UD.Enabled = Not myOBJ.StatusModel._LockLowValue
        Else
            _UD.Left = UD_H_LEFT
            _UD.Enabled = Not myOBJ.StatusModel._LockHighValue
        End If
        _UD.Width = UD__WIDTH
        _UD.Visible = True
    End Sub
    ''' <summary>
    ''' Loads only a visible up-down, scaled by the step; for example HVal 3 with step 20 shows 60.
    ''' The handler is detached so the load does not send.
    ''' </summary>
    Private Sub VM_UDH_Update()
        If OBJ_UDH.Visible Then
            RemoveHandler OBJ_UDH.ValueChanged, AddressOf OBJ_UDH_ValueChanged
            OBJ_UDH.Value = myOBJ.HVal * STEP_UD
            AddHandler OBJ_UDH.ValueChanged, AddressOf OBJ_UDH_ValueChanged
        End If

    End Sub
    Private Sub VM_UDL_Update()
        If OBJ_UDL.Visible Then
            RemoveHandler OBJ_UDL.ValueChanged, AddressOf OBJ_UDL_ValueChanged
            OBJ_UDL.Value = myOBJ.LVal * STEP_UD
            AddHandler OBJ_UDL.ValueChanged, AddressOf OBJ_UDL_ValueChanged
        End If
    End Sub

    Private Sub OBJ_TB_Focus(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        GroupBox_OBJ_ValueEdit.Focus()
    End Sub

    ''' <summary>
    ''' Sends (shown value / step) * 256 plus a low part. The low part is LVal, except for fDEL
    ''' objects in _Unit mode, where the high up-down's own byte is used. For example 60 with step
    ''' 20 and LVal 7 sends 3 * 256 + 7 = 775.
    ''' </summary>
    Private Sub OBJ_UDH_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myLVal As Integer = myOBJ.LVal
        If myOBJ.StatusModel._Func = OBJ_SM_Func.fDEL Then
            If myOBJ.ValueModel._Unit Then
                myLVal = OBJ_UDH.Value / STEP_UD
            End If
        End If
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Value, 0, CInt(OBJ_UDH.Value / STEP_UD * 256 + myLVal))
    End Sub
    ''' <summary>
    ''' Sends a high part * 256 + (shown value / step). The high part is HVal, except for fDEL
    ''' objects in _Unit mode, where the low up-down's byte is used for both halves. For example
    ''' HVal 2 with 40 at step 20 sends 2 * 256 + 2 = 514.
    ''' </summary>
    Private Sub OBJ_UDL_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _oldVal As Integer = myOBJ.HVal
        If myOBJ.StatusModel._Func = OBJ_SM_Func.fDEL Then
            If myOBJ.ValueModel._Unit Then
                _oldVal = OBJ_UDL.Value / STEP_UD
            End If
        End If
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Value, 0, CInt(_oldVal * 256 + OBJ_UDL.Value / STEP_UD))
    End Sub

    ''' <summary>
    ''' Formats the array value into the edit box title. Temperature and pressure are rounded to
    ''' tenths through an Integer, so 23.46 becomes 234.6, then 235, then "23.5 °C". Voltage and
    ''' current are rounded to hundredths. Percent, word and float values are printed as they are,
    ''' and frequency is printed as an Integer.
    ''' </summary>
    Private Sub VM_TL_Value(ByVal val As Object)
        Dim strTmp As String
        Select Case myOBJ.FormatArray
            Case FORMAT_IA.FORMAT_IA_WORD
                strTmp = val.ToString
            Case FORMAT_IA.FORMAT_IA_FLT
                strTmp = val.ToString
            Case FORMAT_IA.FORMAT_IA_TEMPERATURE
                Dim div10 As Integer
                Dim V As Double
                div10 = CDbl(val) * 10
                V = div10
                V /= 10
                strTmp = V.ToString & " °C"
            Case FORMAT_IA.FORMAT_IA_VOLTAGE
                Dim div100 As Integer
                Dim V As Double
                div100 = CDbl(val) * 100
                V = div100
                V /= 100
                strTmp = V.ToString & " V"
            Case FORMAT_IA.FORMAT_IA_PERCENT
                strTmp = val.ToString & " %"
            Case FORMAT_IA.FORMAT_IA_CURRENT
                Dim div100 As Integer
                Dim V As Double
                div100 = CDbl(val) * 100
                V = div100
                V /= 100
                strTmp = V.ToString & " A"
            Case FORMAT_IA.FORMAT_IA_PRESURE
                Dim div10 As Integer
                Dim V As Double
                div10 = CDbl(val) * 10
                V = div10
                V /= 10
                strTmp = V.ToString & " Bar"
            Case FORMAT_IA.FORMAT_IA_FREQUENCY
                Dim V As Integer
                V = val
                strTmp = V.ToString & " Hz"
            Case Else
                Exit Sub
        End Select
        GroupBox_OBJ_ValueEdit.Text = strTmp
    End Sub

    ''' <summary>
    ''' Writes "high low" into the first row of ListBox_Value, which must already exist, then
    ''' refreshes the editors VM_SHOW chose, using the same _Control decoding, with b_update off so
    ''' that none of them sends.
    ''' </summary>
    Private Sub Value_Update()
        b_update = False

        ListBox_Value.Items(0) = modMCS51.byteHEX(myOBJ.HVal) & " " & modMCS51.byteHEX(myOBJ.LVal)
        GroupBox_OBJ_ValueEdit.Enabled = True
        If myOBJ.ValueModel._Unit Then
            If myOBJ.ValueModel._Control <= OBJ_VM_Control._TB Then
                Select Case myOBJ.ValueModel._Control
                    Case OBJ_VM_Control._CB
                        VM_CBL_Update()
                    Case OBJ_VM_Control._UD
                        VM_UDL_Update()
                    Case OBJ_VM_Control._PB
                        VM_PBL_Update()
                    Case OBJ_VM_Control._TB
                        VM_TBL_Update()
                End Select
            End If

        Else
            Select Case CInt(myOBJ.ValueModel._Control And OBJ_VM_Control._TB)
                Case 0
                    VM_CBL_Update()
                Case 1
                    VM_UDL_Update()
                Case 2
                    VM_PBL_Update()
                Case 3
                    VM_TBL_Update()
            End Select
            ' The division gives a Double that is compared with the enum; for example _Control =
            ' 13 gives 12 / 4 = 3.
            Select Case CInt(myOBJ.ValueModel._Control And 12) / 4
                Case OBJ_VM_Control._CB
                    VM_CBH_Update()
                Case OBJ_VM_Control._UD
                    VM_UDH_Update()
                Case OBJ_VM_Control._PB
                    VM_PBH_Update()
                Case OBJ_VM_Control._TB
                    VM_TBH_Update()

            End Select
        End If
        b_update = True
    End Sub
    ''' <summary>
    ''' Sends the full 16-bit myOBJ.Value as new value data; skipped while b_update is off.
    ''' </summary>
    Private Sub OBJ_ValueUpdate()
        If b_update = False Then Exit Sub
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Value, 0, myOBJ.Value)
    End Sub
    Private Sub CommandMessageStart()
        Me.Enabled = False
    End Sub
    Private Sub CommandMessageStop()
        Me.Enabled = True
    End Sub

    Private Sub ListBox_Cross_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox_Cross.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back
                ' Backspace clears all crosses of the object. D writes &HFFFF into the selected
                ' slot, and does nothing while no slot is selected.
                SendCanMsg_OBJ(myOBJ.CAN, messOBJ._ClearCross, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Cross, _OK)
            Case "D", "d"
                If ListBox_Cross.SelectedIndex < 0 Then Exit Sub
                SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Cross, CByte(ListBox_Cross.SelectedIndex), &HFFFF)
        End Select
    End Sub

    ''' <summary>
    ''' Starts a link drag whose text begins with four two-digit hex fields, the same positions that
    ''' a finder drop reads. DoDragDrop blocks until the drop ends. Any exception is caught and
    ''' ignored.
    ''' </summary>
    Private Sub PictureBox_Finder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Finder.MouseDown
        Try
            Dim tmp As System.Windows.Forms.PictureBox
            tmp = DirectCast(sender, System.Windows.Forms.PictureBox)
            'CAN + NND + OBJ + STATUS + Chr(95h) + Name_OBJ + Chr(95h) + Help
            Dim strTXT As String
            strTXT = modMCS51.byteHEX(myOBJ.CAN) & modMCS51.byteHEX(myOBJ.NND) & modMCS51.byteHEX(myOBJ.Number) & modMCS51.byteHEX(myOBJ.STATUS) & _
                                                Chr(&H95) & myOBJ.Name & Chr(&H95) & myOBJ.Help

            ' The finder takes no drop of its own link while the drag runs. DoDragDrop returns only
            ' after the drop ends, so the two lines below run afterwards.
            PictureBox_Finder.AllowDrop = False
            tmp.DoDragDrop(strTXT, DragDropEffects.Link)
            PictureBox_Finder.AllowDrop = True
            self_drag = True
        Catch ex As Exception

        End Try

    End Sub
    Private Sub PictureBox_Finder_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Finder.MouseUp

    End Sub

    ''' <summary>
    ''' Only text data gets the Link effect; anything else keeps the default effect, so it cannot be
    ''' dropped.
    ''' </summary>
    Private Sub PictureBox_Finder_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox_Finder.DragEnter
        If e.Data.GetDataPresent("Text") Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub

    Private Sub PictureBox_Finder_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox_Finder.DragDrop

        'Scheme: CAN + NND + Cross_num + OBJ + Status
        Dim strTXT As String
        Dim _can As Byte
        Dim _nnd As Byte
        Dim _cross As Byte
        Dim _obj As Byte

        strTXT = e.Data.GetData("Text")
        ' Fields are taken by position as hex: characters 1–2, 3–4, 5–6, 7–8. For example,
        ' "0A030105" gives 10, 3, 1 and 5. Shorter or non-hex text is dropped and nothing is sent.
        Try
            _can = CByte("&h" & Mid(strTXT, 1, 2))
            _nnd = CByte("&h" & Mid(strTXT, 3, 2))
            _cross = CByte("&h" & Mid(strTXT, 5, 2))
            _obj = CByte("&h" & Mid(strTXT, 7, 2))
        Catch ex As Exception
            Exit Sub
        End Try
        ' The four fields go in order into the node, object, status and cross-slot places of
        ' SendCanMsg_OBJ, so the message targets node _can, object _nnd, slot _cross, and carries
        ' valUInt16 of this control's NND and Number. A string from ListBox_Cross_MouseDown (NND,
        ' number, row, status) lines up with those places.
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, _can, _nnd, _obj, eventOBJ._nothing, typeOBJ._Cross, _cross, valUInt16(myOBJ.NND, myOBJ.Number))
    End Sub
    Private Sub ListBox_Cross_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox_Cross.DragEnter
    End Sub

    Private Sub ListBox_Cross_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox_Cross.DragDrop
    End Sub

    Private Sub ListBox_Cross_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox_Cross.MouseMove
    End Sub

    ''' <summary>
    ''' Selects the row under the pointer, or no row. A left press on a filled row starts a link
    ''' drag of NND, number, row index and status. A right press on a filled row attaches the cross
    ''' menu, which MouseUp removes again, with Delete disabled for an "FF FF" row.
    ''' </summary>
    Private Sub ListBox_Cross_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox_Cross.MouseDown
        Dim iItem As Integer
        Dim p As New System.Drawing.Point(e.X, e.Y)
        Dim myListBox As System.Windows.Forms.ListBox

        myListBox = DirectCast(sender, System.Windows.Forms.ListBox)

        iItem = myListBox.IndexFromPoint(p)
        ListBox_Cross.SelectedIndex = iItem
        If iItem = -1 Then Exit Sub
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Dim _string As String = byteHEX(myOBJ.NND) & byteHEX(myOBJ.Number) & _
                                        byteHEX(iItem) & byteHEX(myOBJ.STATUS)

                If ListBox_Cross.SelectedItem = "-- --" OrElse iItem < 0 Then Exit Select
                myListBox.DoDragDrop(_string, DragDropEffects.Link)
            Case Windows.Forms.MouseButtons.Right
                If iItem > 2 Then Exit Sub
                If ListBox_Cross.SelectedItem = "-- --" Then Exit Sub
                GroupBox_OBJ_Cross.Controls("ListBox_Cross").ContextMenuStrip = ContextMenuStrip_Cross
                If ListBox_Cross.SelectedItem = "FF FF" Then
                    DeleteCrossToolStripMenuItem.Enabled = False
                Else
                    DeleteCrossToolStripMenuItem.Enabled = True
                End If
        End Select
    End Sub
    Private Sub ListBox_Cross_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox_Cross.MouseUp
        GroupBox_OBJ_Cross.Controls("ListBox_Cross").ContextMenuStrip = Nothing
    End Sub

    ''' <summary>
    ''' With status bit 1 clear, pressing sends the status with bit 2 flipped and releasing sends it
    ''' with bit 2 cleared; for example &amp;H00 sends &amp;H04 on press and &amp;H00 on release.
    ''' With bit 1 set, pressing sends bit 2 set and releasing sends nothing.
    ''' </summary>
    Private Sub Button_State_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_State.MouseDown
        Dim stat As Byte
        stat = myOBJ.STATUS
        If (myOBJ.STATUS And 2) = 0 Then
            stat = (stat Xor 4)
        Else
            stat = (stat Or 4)
        End If
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._Event, myOBJ.NND, myOBJ.Number, stat, eventOBJ._change, typeOBJ._Status)
    End Sub
    Private Sub Button_State_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_State.MouseUp
        Dim stat As Byte
        stat = myOBJ.STATUS
        If (myOBJ.STATUS And 2) = 0 Then
            stat = stat And (Not 2 ^ 2)
            SendCanMsg_OBJ(myOBJ.CAN, messOBJ._Event, myOBJ.NND, myOBJ.Number, stat, eventOBJ._change, typeOBJ._Status)
        End If
    End Sub

    ''' <summary>
    ''' Read by the _Close branch of WndProc to decide whether the control disposes itself.
    ''' </summary>
    Public Property isClosing() As Boolean
        Get
            Return bClosing
        End Get
        Set(ByVal value As Boolean)
            bClosing = value
        End Set
    End Property

    ''' <summary>
    ''' Hiding the name box shrinks the control by its height; showing it restores the height
    ''' recorded in the constructor.
    ''' </summary>
    Public Property VisibleMark() As Boolean
        Get
            Return b_VisibleMark
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                TextBox_OBJ_Name.Visible = True
                Me.Height = myHeight
            Else
                TextBox_OBJ_Name.Visible = False
                Me.Height = myHeight - TextBox_OBJ_Name.Height
            End If
            b_VisibleMark = value
        End Set
    End Property

    ''' <summary>
    ''' Writes both the model name and the name box; a name received by message reaches only the
    ''' model.
    ''' </summary>
    Public Property Mark() As String
        Get
            Return myOBJ.Name
        End Get
        Set(ByVal value As String)
            myOBJ.Name = value
            TextBox_OBJ_Name.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the model help text and sets it as the name box tooltip.
    ''' </summary>
    Public Property Help() As String
        Get
            Return myOBJ.Help
        End Get
        Set(ByVal value As String)
            myOBJ.Help = value
            toolTip1.SetToolTip(TextBox_OBJ_Name, value)
            toolTip1.Active = True
        End Set
    End Property

    ''' <summary>
    ''' Setting it resets the cross list and requests the data again through ListBox_Cross_Build.
    ''' </summary>
    Public Property CrossCount() As Integer
        Get
            Return myOBJ.CrossCount
        End Get
        Set(ByVal value As Integer)
            myOBJ.CrossCount() = value
            ListBox_Cross_Build(True)
        End Set
    End Property

    ''' <summary>
    ''' Default indexer over the model's crosses; setting it does not touch the cross list or send
    ''' anything.
    ''' </summary>
    Default Public Property Cross(ByVal _num As Integer) As Integer
        Get
            Return myOBJ.Cross(_num)
        End Get
        Set(ByVal value As Integer)
            myOBJ.Cross(_num) = value
        End Set

    End Property

    ''' <summary>
    ''' Value and Status write only the model; nothing is redrawn or sent.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return myOBJ.Value
        End Get
        Set(ByVal value As Integer)
            myOBJ.Value = value
        End Set
    End Property
    Public Property Status() As Byte
        Get
            Return myOBJ.STATUS
        End Get
        Set(ByVal value As Byte)
            myOBJ.STATUS = value
        End Set
    End Property
    ''' <summary>
    ''' These flags turn true when the first matching event arrives in WndProc.
    ''' </summary>
    Public ReadOnly Property isStatus() As Boolean
        Get
            Return myOBJ.isStatus
        End Get

    End Property
    Public ReadOnly Property isCross() As Boolean
        Get
            Return myOBJ.isCross
        End Get

    End Property
    Public ReadOnly Property isValue() As Boolean
        Get
            Return myOBJ.isValue
        End Get

    End Property

    'PRIVATE
    Private Sub ListBox_Cross_Build(ByVal _refresh As Boolean)
        ' Resets the list to two "-- --" rows, sized for three item heights, and marshals itself
        ' onto the UI thread when needed. With _refresh it asks the node for the value, all
        ' crosses and the object info.
        If Me.InvokeRequired Then
            Dim d As New ListBox_Cross_Build_SAFE(AddressOf ListBox_Cross_Build)
            Me.Invoke(d, New Object() {_refresh})
        Else
            ListBox_Cross.BeginUpdate()
            ListBox_Cross.Items.Clear()
            ListBox_Cross.Height = ListBox_Cross.ItemHeight * 3
            For i As Integer = 0 To 1
                ListBox_Cross.Items.Add("-- --")
            Next
            ListBox_Cross.EndUpdate()

            If _refresh Then
                ' Requests go out only when g_XAF.NND is not 255, that node reports objects, and
                ' this object's node is not 0. The last message carries this object's number in
                ' the first of eight bytes.
                If g_XAF.NND <> 255 AndAlso arrCAN(g_can).arrNND(g_XAF.NND).OBJs > 0 AndAlso myOBJ.NND <> 0 Then
                    SendCanMsg_OBJ(g_can, messOBJ._RequestData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Value, 0)
                    SendCanMsg_OBJ(g_can, messOBJ._RequestData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Cross, _ALL, 0)
                    Dim _ex(7) As Byte
                    _ex(0) = myOBJ.Number
                    hwCAN.SendCanMsg(g_can, g_id_obj(&H10200000, myOBJ.NND, _ME, 0), 128, 1, _ex)
                End If


            End If
        End If
    End Sub

#Region "Context menu Status"
    ''' <summary>
    ''' Saves the current status as the node's default for this object; the two restore items send
    ''' reset and factory requests marked _WARNING.
    ''' </summary>
    Private Sub SaveStatusAsDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveStatusAsDefaultToolStripMenuItem.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._DefaultData, myOBJ.NND, myOBJ.Number, myOBJ.STATUS, eventOBJ._nothing, typeOBJ._Status, 0, myOBJ.STATUS)
    End Sub

    Private Sub RestoreStatusDefaultSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreStatusDefaultSettingToolStripMenuItem.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._ResetData, myOBJ.NND, myOBJ.Number, _WARNING, eventOBJ._nothing, typeOBJ._Status, 0)
    End Sub

    Private Sub RestoreStatusFactorySettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreStatusFactorySettingToolStripMenuItem.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._FactoryData, myOBJ.NND, myOBJ.Number, _WARNING, eventOBJ._nothing, typeOBJ._Status, 0)
    End Sub

#End Region

#Region "Context menu Value"
    ''' <summary>
    ''' Value counterparts of the status menu items; save and reset pass the current status and
    ''' value.
    ''' </summary>
    Private Sub SaveValueAsDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveValueAsDefaultToolStripMenuItem.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._DefaultData, myOBJ.NND, myOBJ.Number, myOBJ.STATUS, eventOBJ._nothing, typeOBJ._Value, 0, myOBJ.Value)
    End Sub

    Private Sub RestoreValueDefaultSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreValueDefaultSettingToolStripMenuItem.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._ResetData, myOBJ.NND, myOBJ.Number, myOBJ.STATUS, eventOBJ._nothing, typeOBJ._Value, 0, myOBJ.Value)
    End Sub

    Private Sub RestoreValueFactorySettingToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreValueFactorySettingToolStripMenuItem1.Click
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._FactoryData, myOBJ.NND, myOBJ.Number, _WARNING, eventOBJ._nothing, typeOBJ._Value)
    End Sub
#End Region

#Region "Context menu cross"
    ''' <summary>
    ''' Deletes by writing &amp;HFFFF into the selected slot; it does nothing without a selection.
    ''' </summary>
    Private Sub DeleteCrossToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCrossToolStripMenuItem.Click
        If ListBox_Cross.SelectedIndex = -1 Then Exit Sub
        If ListBox_Cross.SelectedValue = "-- --" OrElse ListBox_Cross.SelectedValue = "FF FF" Then Exit Sub
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._NewData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Cross, CByte(ListBox_Cross.SelectedIndex), &HFFFF)
    End Sub

    ''' <summary>
    ''' Asks for the factory setting of the selected slot only.
    ''' </summary>
    Private Sub RestoreCrossFactorySettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreCrossFactorySettingToolStripMenuItem.Click
        If ListBox_Cross.SelectedIndex = -1 Then Exit Sub
        If ListBox_Cross.SelectedValue = "-- --" Then Exit Sub
        SendCanMsg_OBJ(myOBJ.CAN, messOBJ._FactoryData, myOBJ.NND, myOBJ.Number, 0, eventOBJ._nothing, typeOBJ._Cross, CByte(ListBox_Cross.SelectedIndex), &HFFFF)
    End Sub

#End Region

    ''' <summary>
    ''' The host applies the opacity through ev_Opacity; this control only picks appOpacity or 1.
    ''' </summary>
    Private Sub ChB_Transparent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChB_Transparent.CheckedChanged
        If ChB_Transparent.Checked Then
            myOpacity = appOpacity
        Else
            myOpacity = 1
        End If
        RaiseEvent ev_Opacity(myOpacity)
    End Sub

    ''' <summary>
    ''' The glyph shows the state, and the host applies it through ev_OnTop.
    ''' </summary>
    Private Sub ChB_OnTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChB_OnTop.CheckedChanged
        If ChB_OnTop.Checked Then
            ChB_OnTop.Text = "¤"
        Else
            ChB_OnTop.Text = "/"
        End If
        RaiseEvent ev_OnTop(ChB_OnTop.Checked)
    End Sub

    ''' <summary>
    ''' Status bit checkboxes indexed by bit number, created in CB_STATUS_INIT.
    ''' </summary>
    Private OBJ_CH_BIT(7) As System.Windows.Forms.CheckBox
    Const CB_STATE_WIDTH As Integer = 75
    Const CB_STATE_LEFT As Integer = 8
    Const CB_STATE_TOP As Integer = 13
    Const CB_STATE_DELTA As Integer = 4

    ''' <summary>
    ''' Shared tab order counter: the status bits take 17 to 24, then the value checkboxes take 25
    ''' to 40, alternating high and low.
    ''' </summary>
    Private TabId As Integer = 17


    '---- Cross ----
    Private OBJ_CBH(7), OBJ_CBL(7) As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Checkbox size and the step between checkbox rows and columns.
    ''' </summary>
    Const CB_SIZE As Integer = 14
    Const CB_LEFT As Integer = 8
    Const CB_TOP As Integer = 14
    Private OBJ_PBH, OBJ_PBL As System.Windows.Forms.PictureBox
    Private PB_L_HIGH As Integer = 8
    Private PB_L__LOW As Integer = 64

    Private PB_T_HIGH As Integer = 14
    Private PB_T__LOW As Integer = 29

    Private PB_W_FULL As Integer = 111
    Private PB_W_HALF As Integer = 55

    Private PB_H_FULL As Integer = 27
    Private PB_H_HALF As Integer = 13

    Private PBH_VALUE As Integer = 0
    Private PBL_VALUE As Integer = 0
    ''' <summary>
    ''' Divisors for the bar length in PB_Paint; VM_PBL_Visible resets the low one to match the
    ''' value scale.
    ''' </summary>
    Private PBH_MAX As Integer = 255
    Private PBL_MAX As Integer = 255
    ''' <summary>
    ''' Enabled bars use the highlight colour with a black frame; locked bars are grey with a dim
    ''' grey frame, and the same dim pen draws the status box line.
    ''' </summary>
    Private mColorEnable As System.Drawing.Color = Drawing.Color.FromName("Highlight")
    Private mColorDisable As System.Drawing.Color = Drawing.Color.FromName("DarkGray")
    Private mColorBack As System.Drawing.Color = Drawing.Color.FromName("Window")
    Private mColorFrame As System.Drawing.Color = Drawing.Color.FromName("WindowFrame")
    Private mPenEnable As System.Drawing.Pen = System.Drawing.Pens.Black
    Private mPenDisable As System.Drawing.Pen = System.Drawing.Pens.DimGray
    '--
    Private OBJ_TBH, OBJ_TBL As System.Windows.Forms.TrackBar

    'editing
    Private TB____TOP As Integer = 12
    'at even half width
    Private TB_W_FULL As Integer = ME_WIDTH - 2 * border
    ''' <summary>
    ''' In the vertical layout the high trackbar starts at x = 1 and the low one at x = 65 - border.
    ''' </summary>
    Private TB_W_HALF As Integer = 65 - border + 1
    'standard
    Private TB_HEIGHT As Integer = 30
    Private TB_L_HIGH As Integer = 1
    Private TB_L__LOW As Integer = 65 - border


    ''' <summary>
    ''' Trackbar ranges; VM_TBL_Visible sets the low one from the value scale.
    ''' </summary>
    Private TBH_MAX As Integer = 255
    Private TBL_MAX As Integer = 255
    '--
    Private OBJ_UDH, OBJ_UDL As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' In the vertical layout the up-downs sit side by side at x = 8 and x = 64, each 55 px wide,
    ''' at y = 18.
    ''' </summary>
    Private UD_H_LEFT As Integer = 8
    Private UD_L_LEFT As Integer = 64
    Private UD____TOP As Integer = 18
    Private UD__WIDTH As Integer = 55
    Private UDH_MAX As Integer = 255
    Private UDL_MAX As Integer = 255

#Region "COLLISION"

    ''' <summary>
    ''' Set after a finder drag returns.
    ''' </summary>
    Private self_drag As Boolean = False

#End Region


End Class
