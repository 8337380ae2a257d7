' Draws a scrollable, zoomable logic-analyser timeline in which each row is one object: either a
' bit, drawn as a high/low trace, or a 16-bit value, marked at each change. The timeline is built
' from the message list of the clsReadFile set through ReadFile. Scrolling, resizing or rescaling
' leads to Rebuild, which maps the messages of the visible time window into the arrView ring of
' pixel columns; OnPaint then walks that ring. A BackgroundWorker scans older messages for objects
' whose state before the window is still unknown. Mouse handlers move two measurement cursors or
' drag a selection and report through events, while WndProc turns posted window messages into
' status and bit-text events. The flags mRebuild and mRepaint keep painting and the worker out of
' the arrays while they are rebuilt.
Imports System.Threading
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Partial Public Class ctrlAnalizer
    Inherits Control

#Region " Region Fields Variables "

    ''' <summary>
    ''' Fires every second; its callback only acts after DisposeAdd, when it stops and releases this
    ''' timer.
    ''' </summary>
    Private mTimerSEC As Threading.Timer

    ''' <summary>
    ''' Worker loop that moves the grid during live mode; it runs until mDispose is set.
    ''' </summary>
    Private mThread As New Thread(AddressOf MyThreadProc)
    ''' <summary>
    ''' Set by DisposeAdd; it ends MyThreadProc, makes WndProc drop every message and lets
    ''' OnTimerSEC release the timer.
    ''' </summary>
    Private mDispose As Boolean = False

    Private prevx As Integer = 0
    Private count As Integer = 0

#End Region
#Region " Events explorer Declarations "
    ''' <summary>Event declaration for PutMessage</summary>
    ''' <remarks>Обновление информации о сообщении</remarks>
    Friend Event evAnalizer_Message(ByRef _OBJs As OBJ_STRUCT)
    ''' <summary>Event declaration for PutMessage</summary>
    ''' <remarks>Обновление информации о сообщении</remarks>
    Friend Event evAnalizer_InfoOBJ(ByVal _id As Integer, ByVal _extra As Integer, ByRef _info As String)
    ''' <summary>Event declaration for PutMessage</summary>
    ''' <remarks>Обновление информации о сообщении</remarks>
    Friend Event evAnalizer_InfoBIT(ByVal _id As Integer, ByVal _extra As Integer, ByRef _info As String)

    ''' <summary>
    ''' Raised with the view structure whenever a cursor or the hover time changes, so a parent can
    ''' show measurements.
    ''' </summary>
    Friend Event evAnalizer_Mesure(<[In]()> ByRef _mesure As STRUCT_VIEW)
    ''' <summary>
    ''' Raised after a drag selection with its span in milliseconds, for the parent to apply as a
    ''' new scale.
    ''' </summary>
    Friend Event evAnalizer_ScaleScreen(ByVal _ms As Integer)
    ''' <summary>
    ''' Raised with the raw wheel delta when Ctrl is held.
    ''' </summary>
    Friend Event evAnalizer_ScaleUpDown(ByVal _up_down As Integer)
    ''' <summary>
    ''' Raised when a mouse release ends without a usable selection.
    ''' </summary>
    Friend Event evAnalizer_ParentSetlect()
    ''' <summary>
    ''' Raised with the per-object cur_state and cur_value computed at cursor A, or with all states
    ''' reset to -1.
    ''' </summary>
    Friend Event evAnalizer_ViewStates(ByRef _arr() As OBJ_TYPE_VIEW)
    ''' <summary>
    ''' Raised with cursor A converted from milliseconds to whole seconds.
    ''' </summary>
    Friend Event evAnalizer_MapPosition(ByVal _sec As Integer)

#End Region

#Region "Class Variables"

#Region "Variables Private Thread"

    ''' <summary>
    ''' Per-index text buffers that gather bit-info chunks in WndProc until a chunk ending in a zero
    ''' byte arrives.
    ''' </summary>
    Private strBitsInfo(30) As String
    Private strNameInfo(30) As String
    ''' <summary>
    ''' Work parameters handed to mBGW by Rebuild.
    ''' </summary>
    Private sF As BGW_FIND = New BGW_FIND

#End Region

#Region "Variables Draw Measurments Cursors AB"

    ''' <summary>
    ''' Shared view state, all in milliseconds from TimeNull. It holds the visible window ms_v0 to
    ''' ms_v1 and its width ms_dv, cursors ms_c0 and ms_c1, hover time ms_cc, and the recording
    ''' length TimeALL.
    ''' </summary>
    Private sV As STRUCT_VIEW = New STRUCT_VIEW

#End Region

#Region "Class Variables Grid"

    ' Variables for the background color, selection color and grid color
    Private mBackColor As Color = Color.Black
    Private mSelectColor As Color = Color.FromArgb(45, Color.White)
    Private mGridColor As Color = Color.FromArgb(90, Color.Black)
    Private mBackBrush As New SolidBrush(mBackColor)
    Private mSelectBrush As New SolidBrush(mSelectColor)
    Private mGridPen As New Pen(Color.FromArgb(50, Color.White))
    Private mRange As Rectangle = New Rectangle

    ''' <summary>
    ''' Horizontal pixel offset of the first vertical grid line. It is zero or negative when
    ''' browsing, so lines stay on whole grid times, and is animated by MyThreadProc in live mode.
    ''' </summary>
    Private mMoveGrid As Integer = 0

#End Region
#Region "Class Variables Sock Buffers"

    ''' <summary>
    ''' Also the sleep time of MyThreadProc when not in live mode.
    ''' </summary>
    Private mRefresh As Integer = 50        ' Refresh data cycle ms
    ''' <summary>
    ''' Pixels per grid cell: 1000 / 50 gives 20, so one cell of mGridT ms is 20 pixels wide and, at
    ''' the default 1000 ms, one pixel is 50 ms.
    ''' </summary>
    Private mGridW As Integer = 1000 / mRefresh
    ''' <summary>
    ''' Row height in pixels; each object occupies one row below the header.
    ''' </summary>
    Private mGridH As Integer = 17

    ''' <summary>
    ''' Height and width of the trace area; MeResize recomputes both on every resize.
    ''' </summary>
    Private mViewH As Integer = Height - SystemInformation.HorizontalScrollBarHeight
    Private mViewW As Integer = Width
    ''' <summary>
    ''' Milliseconds covered by the whole width, mGridT * mViewW / mGridW, kept current by MeRecalc;
    ''' 800 px at 1000 ms per 20 px gives 40000 ms.
    ''' </summary>
    Private mViewT As Integer = (mGridT * mViewW) / mGridW
    ''' <summary>
    ''' True while Rebuild refills arrView; OnPaint skips drawing and the worker abandons its search
    ''' while it is set.
    ''' </summary>
    Private mRebuild As Boolean = False
    ''' <summary>
    ''' True while OnPaint runs; Rebuild pumps messages until it clears, so the arrays are not
    ''' rewritten mid-paint.
    ''' </summary>
    Private mRepaint As Boolean = False

    Private Const D_SPACE_LINE As Integer = 2
    ''' <summary>
    ''' Trace height inside a row: the high level is drawn at the top and the low level mLineH
    ''' pixels lower.
    ''' </summary>
    Private mLineH As Integer = mGridH - 4
    ''' <summary>
    ''' Ring indices of the first and closing columns that Rebuild produced and OnPaint walks.
    ''' </summary>
    Private idView0 As Integer = 0
    Private idView1 As Integer = 0
    ''' <summary>
    ''' Pixel x of the drag-selection start and current end; equal values mean no selection.
    ''' </summary>
    Private mSelect0 As Integer = 0, mSelect1 As Integer = 0

    ''' <summary>
    ''' Ring of pixel columns. Each entry holds its x Pixel, a State mask of all bit objects, a
    ''' Change mask of objects that changed there, and the current Value per value object.
    ''' </summary>
    Private arrView(MAX_ARR_VIEW - 1) As ARR_VIEW
    ''' <summary>
    ''' Per-object row description: type, state and value at cursor A, and the min and max values
    ''' seen.
    ''' </summary>
    Friend arrTypeView(30) As OBJ_TYPE_VIEW
    ''' <summary>
    ''' Ring index of each object's first column inside the window, -1 if none.
    ''' </summary>
    Private offFirst(30) As Integer
    ''' <summary>
    ''' X of each object's first message in the window; mViewW means not seen yet, and Rebuild pulls
    ''' it back to pixEOF.
    ''' </summary>
    Private pixFirst(30) As Integer
    ''' <summary>
    ''' True once the worker has found the object's state before the window, so its trace starts at
    ''' x 0 instead of at its first message. The array is also the lock object shared by Rebuild and
    ''' the worker.
    ''' </summary>
    Private pixPrev(30) As Boolean
    ''' <summary>
    ''' Pixel where the recording ends; the closing column is cut there.
    ''' </summary>
    Private pixEOF As Long

    ''' <summary>
    ''' Per-row trace pens, all lime until SetPen replaces one.
    ''' </summary>
    Private arrPen(30) As Pen
    Private mColorC0 As Color = Color.FromArgb(&H7F, Color.White)
    Private mColorC1 As Color = Color.FromArgb(&H7F, Color.Cyan)
    Private mPenC0 As New Pen(mColorC0)
    Private mPenC1 As New Pen(mColorC1)

#End Region
#Region "Class Variables Socket"

    ''' <summary>
    ''' CAN channel used as the first key into coll_hVOBJ.
    ''' </summary>
    Private mCAN As Byte = g_can
    ''' <summary>
    ''' Grid period in ms that sets the live-mode animation speed; SetGridTime keeps it equal to the
    ''' new scale.
    ''' </summary>
    Private mPeriod As Integer = 200        ' Period Go
    Private mHeaderH As Integer = 16
    Private mBorderH As Integer = 3
    Private mStartSock As Boolean = False
    Private mStartTime As DateTime
    Private mGo As Boolean = False
    Private mStop As Boolean = False
    Private mGrid As Boolean = True
    ''' <summary>
    ''' Seconds before the window from which Rebuild starts reading, so bit states set shortly
    ''' before the left edge are picked up without the worker.
    ''' </summary>
    Private mTimeBefore As Integer = 20

    ''' <summary>
    ''' Milliseconds per grid cell; together with mGridW it sets the scale of every pixel/time
    ''' conversion.
    ''' </summary>
    Private mGridT As Integer = 1000        ' Scale Grid msec (scroll range)
    Private mItemsCount As Integer = 0
    Private mTopItem As Integer = 0
    Private mSelectItemIndex As Integer = -1
    ''' <summary>
    ''' Source of the recorded messages, the per-second index ArraySEC, CountSEC, CountMess and
    ''' TimeNull.
    ''' </summary>
    Private WithEvents mRF As clsReadFile

    ''' <summary>
    ''' When set, a left drag selects an area to zoom into and a right click clears; otherwise mouse
    ''' buttons place cursors.
    ''' </summary>
    Private mKeySelect As Boolean = False

#End Region
#Region "Class Objects"

    ''' <summary>
    ''' Work order for the backward search. Unknown holds the object bits still unresolved,
    ''' FindKnown the ones resolved, FindState their bit levels and FindValue their values. AdrBegin
    ''' and AdrFinal bound the message indices scanned downward, and Handle matches handlers to this
    ''' control.
    ''' </summary>
    Private Structure BGW_FIND
        Dim Unknown, FindKnown, FindState As ULong
        Dim Handle As IntPtr
        Dim AdrBegin, AdrFinal As Integer
        Dim FindValue() As UInt16
        Dim FindArray() As Single
    End Structure

#End Region

#End Region

    ''' <summary>
    ''' Designer constructor that also registers the control with its container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        InitializeComponentAdd()
    End Sub

    Protected Sub InitializeComponentAdd()
        ' There are various styles that may be specified, but these 
        ' provide a good set to use when drawing in my Paint event

        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.ResizeRedraw Or _
        ControlStyles.UserPaint Or _
        ControlStyles.OptimizedDoubleBuffer Or _
        ControlStyles.SupportsTransparentBackColor, True)
        ' Add a horizontal scroll bar to the control and dock it to the
        ' bottom of the containing object

        mSBH.Dock = DockStyle.Bottom
        Me.Controls.Add(Me.mSBH)

        Dim i As Integer

        For i = 0 To UBound(arrPen)
            arrPen(i) = Pens.Lime
        Next

        For i = 0 To 30
            With arrTypeView(i)
                .type = _WARNING
                .line_pos = i
                .line_count = 1
            End With
        Next

        For i = 0 To MAX_ARR_VIEW - 1
            ReDim Preserve arrView(i).Value(30)
            ReDim Preserve arrView(i).Array(30)
        Next

        ReDim sF.FindValue(30)
        ReDim sF.FindArray(30)

        mThread.Name = "SyraVik Thread >>> OBJ LOGIC ANALIZER"
        mTimerSEC = New Threading.Timer(New TimerCallback(AddressOf OnTimerSEC), Nothing, 1000, 1000)
    End Sub

    ''' <summary>
    ''' Marks the control as disposing for the thread, the timer and WndProc.
    ''' </summary>
    Private Sub DisposeAdd()
        Me.mDispose = True
    End Sub

    ''' <summary>
    ''' Only progress value 101 leads to a reset; Invoke runs it on the UI thread that owns the
    ''' scroll bar.
    ''' </summary>
    Private Sub mRF_ProcessFileIO(ByVal _percent As Integer) Handles mRF.evProcessFileIO
        If _percent = 101 Then
            Dim d As New mSBH_Value_CB(AddressOf mSBH_Value)
            Me.Invoke(d, New Object() {_percent})
        End If
    End Sub

    ''' <summary>
    ''' Resets the scroll position and both cursors for a newly loaded file, and sets the recording
    ''' length to CountSEC seconds plus one millisecond. Recalculating then rebuilds the view.
    ''' </summary>
    Private Sub mSBH_Value(ByVal _percent As Integer)
        mSBH.Value = 0
        sV.ms_c0 = 0
        sV.ms_c1 = 0
        sV.TimeNull = mRF.TimeNull
        SetTimeALL(mRF.CountSEC * 1000 + 1)
        MeRecalc()
    End Sub

    ''' <summary>
    ''' Live-mode animation: each tick computes the grid offset and repaints. Below a 1000 ms period
    ''' the offset follows the milliseconds part of the elapsed time: period 200 with mGridW 20
    ''' gives 10 ms per pixel, so 350 ms gives 35 mod 20 = 15 px. From 1000 up it steps one pixel
    ''' per tick. Sleep is the per-pixel time, at least 5 ms, or mRefresh when idle.
    ''' </summary>
    Private Sub MyThreadProc()

        ' Execute until dispose is called
        Do While Not mDispose

            Dim _mTime As Integer
            If isGo Then
                _mTime = isPeriod / mGridW
                Dim px As Integer
                If isPeriod >= 1000 Then
                    px = mMoveGrid + 1
                    If px >= mGridW Then px = 0
                Else
                    px = CInt((Now - StartTime).Milliseconds / _mTime) Mod mGridW
                End If
                mMoveGrid = px
                Invalidate()

                If _mTime < 5 Then _mTime = 5
            Else
                _mTime = mRefresh
            End If

            System.Threading.Thread.Sleep(_mTime)
        Loop
    End Sub

    ''' <summary>
    ''' Timer callback; it does nothing until mDispose is set, then stops and disposes the timer,
    ''' ignoring any failure in that teardown.
    ''' </summary>
    Private Sub OnTimerSEC(ByVal [State] As Object)
        If mDispose Then
            Try
                mTimerSEC.Change(0, Threading.Timeout.Infinite)
                mTimerSEC.Dispose()
                mTimerSEC = Nothing
            Catch ex As Exception
                ' ignore
            End Try
        End If
    End Sub

#Region "Analizer Event Custom"

    ''' <summary>
    ''' Handles message &amp;H420, whose WParam points to an OBJ_STRUCT. Object events of status or
    ''' value type are forwarded as evAnalizer_Message. Bit-info text arrives in chunks: data(1) = 0
    ''' starts a new string for that index, data(2) to data(dlc-1) are appended as characters, and a
    ''' zero last byte completes it. The text is then raised through evAnalizer_InfoBIT and the
    ''' buffer is cleared. Messages under three bytes and unfinished chunks return before the base
    ''' handler runs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef mess As Message)
        If mDispose Then
            Return
        End If
        Select Case mess.Msg
            Case &H420
                ' Static, so the marshalled structure is kept between calls.
                Static mStruct As OBJ_STRUCT = Nothing
                mStruct = Marshal.PtrToStructure(mess.WParam, GetType(OBJ_STRUCT))
                Select Case mStruct.mess
                    Case lP_comm._CommOBJ
                        Select Case mStruct.command
                            Case messOBJ._Event
                                Select Case mStruct.type_val
                                    Case typeOBJ._Status
                                        RaiseEvent evAnalizer_Message(mStruct)
                                    Case typeOBJ._Value
                                        RaiseEvent evAnalizer_Message(mStruct)
                                End Select
                        End Select
                    Case lP_comm._BitsOBJ
                        With mStruct
                            Dim m As Integer, c As Integer = .dlc - 1
                            Dim idx As Integer = .index
                            If c < 2 Then
                                Return
                            End If
                            If .data(1) = 0 Then
                                strBitsInfo(idx) = ""
                            End If
                            For m = 2 To c
                                'add symbol to string
                                strBitsInfo(idx) &= Chr(.data(m))
                            Next
                            If .data(c) <> 0 Then
                                Return
                            End If
                            strBitsInfo(idx) = strBitsInfo(idx).Replace("Є", "э")
                            RaiseEvent evAnalizer_InfoBIT(idx, .extra, strBitsInfo(idx))
                            strBitsInfo(idx) = ""
                        End With
                End Select
        End Select
        MyBase.WndProc(mess)
    End Sub

#End Region

#Region "Mouse Cursor Control"

    ''' <summary>
    ''' Only clicks inside the trace band count; x is clamped to the view and converted to a time,
    ''' so x 50 with mGridT 1000 and mGridW 20 gives v0 + 2500 ms. The right button sets cursor B;
    ''' in select mode it instead collapses a selection, or, when none is open, clears both cursors
    ''' and all states. The left button sets cursor A and refreshes the per-object states, or starts
    ''' a selection.
    ''' </summary>
    Private Sub ctrlAnalizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        If e.Y > mViewH Or e.Y < mHeaderH Then
            Return
        End If

        Dim x As Integer = e.X
        If x < 0 Then x = 0
        If x > mViewW Then x = mViewW
        Dim curpos As Integer = ((x * mGridT) \ mGridW) + sV.ms_v0
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                If mKeySelect Then
                    If mSelect0 <> mSelect1 Then
                        mSelect0 = mSelect1
                    Else
                        sV.ms_c0 = 0
                        sV.ms_c1 = 0
                        For i As Integer = 0 To UBound(arrTypeView)
                            arrTypeView(i).cur_state = -1
                        Next
                        RaiseEvent evAnalizer_ViewStates(arrTypeView)
                    End If
                Else
                    sV.ms_c1 = curpos
                End If
            Case Windows.Forms.MouseButtons.Left
                If mKeySelect Then
                    mSelect0 = x
                    mSelect1 = x
                Else
                    sV.ms_c0 = curpos
                    RefreshCursorStates()
                End If
                ' Reported for both left-button cases, so select mode also re-sends the unchanged
                ' cursor A position.
                RaiseEvent evAnalizer_MapPosition(sV.ms_c0 / 1000)
            Case Windows.Forms.MouseButtons.Middle
            Case Windows.Forms.MouseButtons.XButton1
            Case Windows.Forms.MouseButtons.XButton2
        End Select
        ' Every accepted click re-reports the measurements and repaints, including buttons with no
        ' action.
        RaiseEvent evAnalizer_Mesure(sV)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Finds each object's state at cursor A. The cursor time becomes a pixel; the loop skips
    ''' columns left of it, steps back one on overshoot, and evaluates only that column before
    ''' raising the event. Bit objects read their bit once past their first message, else the bit
    ''' found by the worker at idView0, else -1. Value objects scan back to their first column for
    ''' the last changed value. Nothing happens when the cursor is outside the window.
    ''' </summary>
    Private Sub RefreshCursorStates()
        If sV.ms_c0 < sV.ms_v0 OrElse sV.ms_c0 >= sV.ms_v1 Then
            Return
        End If
        Dim view_pix As Integer = ((sV.ms_c0 - sV.ms_v0) * mGridW) \ mGridT
        For i As Integer = Me.idView0 To Me.idView1
            If Me.arrView(i).Pixel < view_pix Then Continue For
            If Me.arrView(i).Pixel > view_pix Then
                If i > Me.idView0 Then
                    i -= 1
                Else
                    i = 0
                End If
            End If
            For j As Integer = 0 To mItemsCount - 1
                Dim _state As Integer = -1
                Select Case Me.arrTypeView(j).type
                    ' Bit object: 1 or 0, or -1 while unknown.
                    Case 0
                        If view_pix >= Me.pixFirst(j) Then
                            _state = IIf(Me.arrView(i).State And (1 << j), 1, 0)
                        Else
                            If Me.pixPrev(j) Then
                                _state = IIf(Me.arrView(Me.idView0).State And (1 << j), 1, 0)
                            End If
                        End If
                    ' Value object: state 2, with cur_value set to the last known value or -1.
                    Case 2
                        _state = 2
                        Dim _value As Integer = -1
                        If view_pix >= Me.pixFirst(j) Then
                            For k As Integer = i To Math.Max(Me.offFirst(j), Me.idView0) Step -1
                                If Me.arrView(k).Change And (1 << j) Then
                                    _value = Me.arrView(k).Value(j)
                                    Exit For
                                End If
                            Next
                        ElseIf Me.pixPrev(j) Then
                            _value = Me.arrView(Me.idView0).Value(j)
                        Else
                            _value = -1
                        End If
                        arrTypeView(j).cur_value = _value
                    Case 3
                        _state = 3
                End Select
                arrTypeView(j).cur_state = _state
            Next
            RaiseEvent evAnalizer_ViewStates(arrTypeView)
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Leaving the control resets the hover time to cursor A and drops any unfinished selection.
    ''' </summary>
    Private Sub ctrlAnalizer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        sV.ms_cc = sV.ms_c0
        mSelect0 = 0
        mSelect1 = 0
        RaiseEvent evAnalizer_Mesure(sV)
    End Sub

    ''' <summary>
    ''' Updates the hover time from x exactly as MouseDown computes it. Outside select mode, moving
    ''' with a button held is handed to MouseDown, so the cursors follow the mouse.
    ''' </summary>
    Private Sub ctrlAnalizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        If e.Y > mViewH Or e.Y < mHeaderH Then
            Return
        End If
        ' update the mouse coordinates and repaint the control 
        Dim x As Integer = e.X
        If x < 0 Then x = 0
        If x > mViewW Then x = mViewW
        sV.ms_cc = ((x * mGridT) \ mGridW) + sV.ms_v0
        If mKeySelect Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                mSelect1 = x
                Invalidate()
            End If
        ElseIf e.Button <> Windows.Forms.MouseButtons.None Then
            ctrlAnalizer_MouseDown(sender, e)
            Return
        End If
        RaiseEvent evAnalizer_Mesure(sV)
    End Sub

    ''' <summary>
    ''' Completes a drag selection. Selections of one grid cell or less, or releases outside the
    ''' band, are dropped. Otherwise the scroll value moves to the selection's left edge and its
    ''' span is reported. Example: a drag from x 100 to 300 at 20 px per 1000 ms shifts the view by
    ''' 5000 ms, and ScaleScreen gets 10000 ms.
    ''' </summary>
    Private Sub ctrlAnalizer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Y > mViewH OrElse e.Y < mHeaderH OrElse Math.Abs(mSelect1 - mSelect0) <= mGridW Then
            mSelect0 = 0
            mSelect1 = 0
            RaiseEvent evAnalizer_ParentSetlect()
            Return
        End If

        Dim val As Integer
        If mSelect1 > mSelect0 Then
            val = mSelect0
        Else
            val = mSelect1
        End If
        val = (val * mGridT) \ mGridW
        ' Clamped because a scroll bar Value above Maximum throws.
        If val + mSBH.Value > mSBH.Maximum Then
            mSBH.Value = mSBH.Maximum
        Else
            mSBH.Value += val
        End If
        val = mSelect1 - mSelect0
        val = Math.Abs(val * mGridT \ mGridW)

        mSelect0 = 0
        mSelect1 = 0
        RaiseEvent evAnalizer_ScaleScreen(val)
    End Sub

    ''' <summary>
    ''' Works only once a recording length exists. With Ctrl the delta goes out for zooming.
    ''' Otherwise the delta is taken as pixels (times 100 with Shift) and converted to ms: 120 in a
    ''' 40000 ms, 800 px view scrolls 6000 ms, clamped to the scroll range.
    ''' </summary>
    Private Sub ctrlAnalizer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If sV.TimeALL.TotalMilliseconds Then
            Dim val As Integer = e.Delta
            If Control.ModifierKeys = Keys.Control Then
                RaiseEvent evAnalizer_ScaleUpDown(val)
            Else
                If Control.ModifierKeys = Keys.Shift Then
                    val *= 100
                End If
                val = (val * mViewT) \ mViewW + mSBH.Value
                If val < 0 Then
                    mSBH.Value = 0
                ElseIf val > mSBH.Maximum Then
                    mSBH.Value = mSBH.Maximum
                Else
                    mSBH.Value = val
                End If
            End If
        End If
    End Sub

#End Region

#Region "Framework Class"
    ''' <summary>
    ''' Any scroll change rebuilds the view, except in live mode or before a recording length is
    ''' set.
    ''' </summary>
    Protected Sub mSBH_Ch(ByVal sender As Object, ByVal e As EventArgs) Handles mSBH.ValueChanged
        If sV.TimeALL.TotalMilliseconds = 0 OrElse isGo Then Return
        Rebuild()
    End Sub

    ''' <summary>
    ''' Rebuilds the visible columns. It flags mRebuild, cancels the worker and waits for painting
    ''' to end. The window comes from the scroll value, or in live mode it ends at the recording
    ''' end. Each matching message for this control updates its object's bit or value in the current
    ''' column, and a new column opens whenever the pixel advances. Objects whose earlier state is
    ''' still unknown go to mBGW.
    ''' </summary>
    Friend Sub Rebuild()
        If mRF.CountMess = 0 Then Return
        mRebuild = True
        If mBGW.IsBusy Then
            mBGW.CancelAsync()
        End If
        Do While mRepaint
            Application.DoEvents()
        Loop
        UseWaitCursor = True
        If Not isGo Then
            idView0 = 0
            idView1 = 0
            ' Keeps vertical grid lines on whole grid times: scroll value 2500 with mGridT 1000
            ' and mGridW 20 gives -(500 * 20 \ 1000) = -10 px.
            mMoveGrid = -(mSBH.Value Mod mGridT) * mGridW \ mGridT
        End If
        sV.ms_dv = (mGridT * mViewW) \ mGridW
        If isGo Then
            Dim ms As Integer = sV.TimeALL.TotalMilliseconds
            If ms > mViewT Then
                sV.ms_v1 = ms
                sV.ms_v0 = ms - sV.ms_dv
            Else
                sV.ms_v0 = 0
                sV.ms_v1 = sV.ms_v0 + sV.ms_dv
            End If
        Else
            sV.ms_v0 = mSBH.Value
            sV.ms_v1 = sV.ms_v0 + sV.ms_dv
        End If

        ' Message index range: it starts mTimeBefore seconds early so states set just before the
        ' window are gathered, and ends two seconds after the window or at the last message.
        Dim sec0 As Integer = (sV.ms_v0 \ 1000) - mTimeBefore
        If sec0 < 0 Then
            sec0 = 0
        End If
        sec0 = mRF.ArraySEC(sec0)
        Dim sec1 As Integer = (sV.ms_v1 \ 1000) + 2
        If sec1 >= mRF.CountSEC Then
            sec1 = mRF.CountMess
        Else
            sec1 = mRF.ArraySEC(sec1)
        End If
        Dim idx0 As Integer = Me.idView0
        Dim px1 As Integer = 0
        ' The first column sits at x 0 with all bits low; every message before the window lands in
        ' it.
        Me.arrView(idx0).Pixel = px1
        Me.arrView(idx0).State = 0
        ' One bit per listed object, so three objects give 7. A bit is cleared only when the
        ' object's first message maps to x 0; the rest need the backward search.
        Dim toBeFind As ULong = (1UL << mItemsCount) - 1UL
        ' Reset under the lock shared with the worker, which writes pixPrev and the first column.
        SyncLock Me.pixPrev
            For j As Integer = 0 To Me.mItemsCount - 1
                Me.offFirst(j) = -1
                Me.pixFirst(j) = Me.mViewW
                Me.pixPrev(j) = False
            Next
        End SyncLock
        For idx As Integer = sec0 To sec1
            Dim ms As Integer = mRF.ArrayMess(idx).ms
            ' Only 29-bit identifiers whose bits 21 to 28 equal 0x10 and whose data(3) is zero are
            ' used. Bits 5 to 12 give the object id, and data(1), which must be below 128, gives
            ' the extra key.
            Dim id As UInt32 = mRF.ArrayMess(idx).id And &H1FFFFFFFUL
            If (id And &H1FE00000UL) <> &H2000000UL OrElse mRF.ArrayMess(idx).data(3) Then
                Continue For
            End If
            Dim _id, _ex As Byte
            _id = CByte(id >> 5 And 255)
            _ex = mRF.ArrayMess(idx).data(1)
            If _ex >= 128 Then
                Continue For
            End If
            SyncLock coll_hVOBJ
                If coll_hVOBJ(mCAN, _id, _ex) Is Nothing Then
                    Continue For
                End If
                For Each map_h As collHandler In coll_hVOBJ(mCAN, _id, _ex)
                    ' Only handlers registered for this control's window handle count.
                    If map_h.handler <> Handle Then Continue For
                    ' The low five bits of the handler index select the object's bit.
                    Dim idx_obj As Integer = map_h.index And 31
                    Dim flag_obj As ULong = CULng(1 << idx_obj)
                    Dim state As ULong = arrView(idx0).State
                    ' Pixel of the message time, (ms - ms_v0) * mViewW \ mViewT; 2500 ms into a
                    ' 40000 ms, 800 px view gives 50. Values of zero or less stay in the first
                    ' column, and values past the width are held at mViewW.
                    Dim px0 As Long = CLng(ms - sV.ms_v0) * mViewW \ mViewT

                    If px0 > 0 Then
                        If px0 > mViewW Then
                            px0 = mViewW
                        End If
                        ' A later pixel opens the next ring column, wrapping at MAX_ARR_VIEW; it
                        ' inherits the previous bit mask and has no change flags.
                        If px0 > px1 Then
                            idx0 += 1
                            If idx0 >= MAX_ARR_VIEW Then idx0 = 0
                            px1 = CInt(px0)
                            With arrView(idx0)
                                .Pixel = px1
                                .State = state
                                .Change = 0
                            End With
                        End If
                    End If

                    ' Messages past the right edge are applied only while the object still has no
                    ' first column.
                    If px0 < mViewW OrElse pixFirst(idx_obj) = mViewW Then
                        ' A handler whose extra equals 1 << extra_value marks a value object. When
                        ' data(4) = 2 the value is data(6) * 256 + data(7); it is stored with a
                        ' change flag and folded into the object's min and max.
                        If map_h.extra = 1 << _extra_value Then
                            If mRF.ArrayMess(idx).data(4) = 2 Then
                                Dim _value As UInt16 = (CUShort(mRF.ArrayMess(idx).data(6)) << 8) + mRF.ArrayMess(idx).data(7)
                                arrView(idx0).Value(idx_obj) = _value
                                arrView(idx0).Change = arrView(idx0).Change Or flag_obj
                                If arrTypeView(idx_obj).max_value < _value Then arrTypeView(idx_obj).max_value = _value
                                If arrTypeView(idx_obj).min_value > _value Then arrTypeView(idx_obj).min_value = _value
                            End If

                        Else
                            ' Otherwise extra is a bit mask tested against data(2) to set or clear
                            ' the object's bit; the change flag is set only when the bit actually
                            ' flips.
                            If CByte(map_h.extra) And mRF.ArrayMess(idx).data(2) Then
                                arrView(idx0).State = state Or flag_obj
                            Else
                                arrView(idx0).State = state And Not flag_obj
                            End If
                            If (arrView(idx0).State Xor state) And flag_obj Then
                                arrView(idx0).Change = arrView(idx0).Change Or flag_obj
                            End If
                        End If
                        ' The first message seen fixes the object's first pixel and column.
                        If pixFirst(idx_obj) = mViewW Then
                            pixFirst(idx_obj) = px1
                            offFirst(idx_obj) = idx0
                            If px1 = 0 Then toBeFind = toBeFind And (Not flag_obj)
                        End If
                    End If
                Next
            End SyncLock
        Next
        ' Recording end as a pixel; first pixels past it are pulled back, so objects without
        ' messages still end their trace there.
        pixEOF = ((sV.TimeALL.TotalMilliseconds - sV.ms_v0) * mViewW) / mViewT
        If pixEOF < mViewW Then
            For j As Integer = 0 To mItemsCount - 1
                If pixFirst(j) > pixEOF Then pixFirst(j) = CInt(pixEOF)
            Next
        End If
        ' Closes the ring with a column at the right edge carrying the last state, which OnPaint
        ' uses to draw traces to the end. Change flags of the first and closing columns are
        ' cleared so no marks appear at the edges.
        idView1 = idx0 + 1
        If idView1 >= MAX_ARR_VIEW Then idView1 = 0
        arrView(idView1).Pixel = mViewW
        arrView(idView1).State = arrView(idx0).State
        arrView(idView1).Change = 0
        arrView(idView0).Change = 0
        mRebuild = False
        mBGW.WorkerSupportsCancellation = True
        ' Waits for any previous search to stop before the worker is reused.
        Do While mBGW.IsBusy
            mBGW.CancelAsync()
            Application.DoEvents()
        Loop
        ' The search runs from the window's first message index back towards the start of the
        ' file.
        If toBeFind <> 0 Then
            sF.Unknown = toBeFind
            sF.AdrBegin = sec0
            sF.AdrFinal = 0
            Try
                ' If reading Handle throws, the rebuild ends here without a search.
                sF.Handle = Me.Handle
            Catch ex As Exception
                Return
            End Try
            mBGW.RunWorkerAsync(sF)
        End If
        UseWaitCursor = False
        Invalidate()
        mSBH.Refresh()
    End Sub

    ''' <summary>
    ''' Background search for each object's last state before the window. It walks message indices
    ''' down from AdrBegin to 1 with the same filters as Rebuild, and records the bit, or for value
    ''' objects with data(4) = 2 the value, of each still-unknown object. It stops once all are
    ''' found, and gives up on cancel or when mRebuild is set. Results go into the first column with
    ''' pixPrev set, then the control repaints.
    ''' </summary>
    Private Sub mBGW_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles mBGW.DoWork
        Dim worker As BackgroundWorker = DirectCast(sender, _
            BackgroundWorker)
        ' Local copy of the structure passed by Rebuild; it shadows the control's field of the
        ' same name.
        Dim sF As BGW_FIND = e.Argument
        System.Threading.Thread.CurrentThread.Name = "SyraVik Thread >>> OBJ LOGIC ANALIZER BG WORKER"
        System.Threading.Thread.Sleep(10)
        sF.FindKnown = 0
        Try
            For idx As Integer = sF.AdrBegin To sF.AdrFinal + 1 Step -1
                ' Also polls mRebuild, because a new Rebuild may start before the cancel request
                ' is seen.
                If worker.CancellationPending OrElse mRebuild Then
                    e.Cancel = True
                    Return
                End If
                Dim id As UInt32 = mRF.ArrayMess(idx).id And &H1FFFFFFFUL
                If (id And &H1FE00000UL) <> &H2000000UL OrElse mRF.ArrayMess(idx).data(3) Then
                    Continue For
                End If
                Dim _id, _ex As Byte
                _id = CByte(id >> 5 And 255)
                _ex = mRF.ArrayMess(idx).data(1)
                If _ex >= 128 Then
                    Continue For
                End If
                SyncLock coll_hVOBJ
                    If coll_hVOBJ(mCAN, _id, _ex) Is Nothing Then
                        Continue For
                    End If
                    For Each map_h As collHandler In coll_hVOBJ(mCAN, _id, _ex)
                        If map_h.handler <> sF.Handle Then Continue For
                        Dim flag_obj As ULong = CULng(1 << (map_h.index And 31))
                        If (sF.Unknown And flag_obj) = 0 Then Continue For
                        If map_h.extra = 1 << _extra_value Then
                            If mRF.ArrayMess(idx).data(4) = 2 Then
                                sF.FindValue(map_h.index And 31) = (CUShort(mRF.ArrayMess(idx).data(6)) << 8) + mRF.ArrayMess(idx).data(7)

                                sF.Unknown = sF.Unknown And Not flag_obj
                                sF.FindKnown = sF.FindKnown Or flag_obj
                            Else
                                Continue For
                            End If
                        Else
                            If CByte(map_h.extra) And mRF.ArrayMess(idx).data(2) Then
                                sF.FindState = sF.FindState Or flag_obj
                            Else
                                sF.FindState = sF.FindState And Not flag_obj
                            End If
                            sF.Unknown = sF.Unknown And Not flag_obj
                            sF.FindKnown = sF.FindKnown Or flag_obj
                        End If
                        If sF.Unknown = 0 Then
                            ' Every object is resolved, so the rest of the scan is skipped.
                            GoTo Anl01
                        End If
                    Next
                End SyncLock
            Next
Anl01:
            If sF.FindKnown <> 0 Then
                SyncLock pixPrev
                    Dim flag_obj As ULong = 1
                    ' Bit i of the masks matches object i, so flag_obj shifts once per row.
                    For i As Integer = 0 To mItemsCount - 1
                        If sF.FindKnown And flag_obj Then
                            Select Case Me.arrTypeView(i).type
                                Case 0
                                    If sF.FindState And flag_obj Then
                                        arrView(Me.idView0).State = arrView(Me.idView0).State Or flag_obj
                                    Else
                                        arrView(Me.idView0).State = arrView(Me.idView0).State And Not flag_obj
                                    End If
                                    pixPrev(i) = True
                                Case 2
                                    arrView(Me.idView0).Value(i) = sF.FindValue(i)
                                    pixPrev(i) = True
                            End Select
                        End If
                        flag_obj <<= 1
                    Next
                End SyncLock
                ' A rebuild that started during the search makes the results stale, so no repaint
                ' is requested.
                If mRebuild Then Return
                Invalidate()
            End If
        Catch ex As Exception
        Finally
            ' The wait cursor is cleared on the UI thread whatever the search outcome, provided
            ' the window still exists.
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub() UseWaitCursor = False))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Paints rows, grid, traces and cursors, and skips the frame during Rebuild. Traces come from
    ''' walking the columns idView0 to idView1, where du is the previous column's bit mask, dc the
    ''' current one and ds the change mask. For bit objects, a level change draws a line at the old
    ''' level from the segment start xp to this column and moves xp, and a change flag adds a
    ''' vertical mark. Value objects get only marks. At the closing column dc = Not du, which
    ''' flushes every open segment.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        mRepaint = True
        If mRebuild Then
            mRepaint = False
            Return
        End If

        Dim _pos, _end As Integer
        Dim val As Integer

        'draw cursor pos
        val = mSelectItemIndex - mTopItem

        ' The selected row is highlighted only when it is at or below the top item.
        If val >= 0 Then
            Dim _rect1 As New Rectangle(0, val * mGridH + HeaderHeight, mViewW, mGridH + 1)
            e.Graphics.FillRectangle(mSelectBrush, _rect1)
        End If

        'draw pressed area
        val = mSelect1 - mSelect0
        If val Then
            Dim _rect1 As Rectangle
            _end = Math.Abs(val)
            If val > 0 Then
                _rect1 = New Rectangle(mSelect0, 0, _end, mViewH)
            Else
                _rect1 = New Rectangle(mSelect1, 0, _end, mViewH)
            End If
            e.Graphics.FillRectangle(mSelectBrush, _rect1)
        End If

        ' Horizontal lines every mGridH below the header; vertical lines every mGridW from the
        ' mMoveGrid offset.
        If mGrid Then
            _pos = mHeaderH
            _end = mViewH / mGridH
            For val = 1 To _end
                e.Graphics.DrawLine(mGridPen, 0, _pos, mViewW, _pos)
                _pos += mGridH
            Next

            _pos = mMoveGrid
            _end = Width / mGridW + 1
            For val = 1 To _end
                e.Graphics.DrawLine(mGridPen, _pos, mHeaderH, _pos, mViewH)
                _pos += mGridW
            Next
        End If

        'draw bits and values
        Dim y0(mItemsCount - 1), y1(mItemsCount - 1) As Integer
        Dim xp(mItemsCount - 1) As Integer
        _pos = mTopItem
        _end = mItemsCount - 1
        val = mHeaderH + 2
        For i As Integer = _pos To _end
            y1(i) = val
            y0(i) = val + mLineH
            val += mGridH
        Next
        Dim du, ds, dc As ULong
        du = arrView(0).State
        ' Indices wrap at MAX_ARR_VIEW, as in the ring written by Rebuild.
        For idx As Integer = idView0 To idView1
            If idx >= MAX_ARR_VIEW Then idx = 0
            ds = arrView(idx).Change
            dc = arrView(idx).State
            Dim mask As ULong = CULng(1 << _pos)
            Dim xf As Integer = arrView(idx).Pixel
            ' The closing column; when the recording ends inside the view it is drawn at pixEOF
            ' and ends the walk without change marks.
            If xf = mViewW Then
                dc = Not du
                If xf >= pixEOF Then
                    xf = pixEOF
                    idx = idView1
                    ds = 0
                End If
            End If

            For j As Integer = _pos To _end
                ' At an object's first pixel, an object with a known earlier state starts its
                ' trace at x 0 with that level; any other object starts at its first message.
                If xf = pixFirst(j) Then
                    If Me.pixPrev(j) Then
                        If offFirst(j) <> -1 AndAlso (arrView(idView0).State And mask) <> (arrView(idView0 + offFirst(j)).State And mask) Then
                            ds = ds Or mask
                        End If
                        du = ((arrView(idView0).State And mask) Or (du And Not mask))
                        xp(j) = 0
                        If xf = mViewW Then
                            dc = Not du
                        End If
                    Else
                        xp(j) = xf
                    End If
                End If

                ' Drawing starts after the object's first pixel, or at that pixel when an earlier
                ' state is known.
                If xf > pixFirst(j) OrElse (xf = pixFirst(j) AndAlso Me.pixPrev(j)) Then
                    Select Case arrTypeView(j).type
                        Case 0
                            'fast view bitmask marks
                            If ((du Xor dc) And mask) <> 0 Then
                                Dim y As Integer
                                If du And mask Then
                                    y = y1(j)
                                Else
                                    y = y0(j)
                                End If
                                If xp(j) > xf Then xf = xp(j)
                                e.Graphics.DrawLine(arrPen(j), xp(j), y, xf, y)
                                xp(j) = xf
                            End If
                            'draw bit change label 
                            If (ds And mask) <> 0 Then
                                e.Graphics.DrawLine(arrPen(j), xf, y0(j), xf, y1(j))
                            End If
                        Case 2
                            'draw value change label 
                            If (ds And mask) <> 0 Then
                                e.Graphics.DrawLine(arrPen(j), xf, y0(j), xf, y1(j))
                            End If
                    End Select
                End If
                mask <<= 1
            Next
            'state prev
            du = arrView(idx).State
        Next
        ' Cursor lines are drawn only when browsing and only inside the window, converted from ms
        ' to pixels.
        If Not isGo Then
            val = sV.ms_c0 - sV.ms_v0
            If val > 0 AndAlso val < sV.ms_dv Then
                val = (val * mGridW) \ mGridT
                e.Graphics.DrawLine(mPenC0, val, 0, val, mViewH)
            End If

            val = sV.ms_c1 - sV.ms_v0
            If val > 0 AndAlso val < sV.ms_dv Then
                val = (val * mGridW) \ mGridT
                e.Graphics.DrawLine(mPenC1, val, 0, val, mViewH)
            End If
        End If
        mRepaint = False
    End Sub

    ''' <summary>
    ''' Clears to the background colour instead of using the base background painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Fill background color 
        e.Graphics.Clear(mBackColor)
    End Sub

    ''' <summary>
    ''' The trace area excludes the bottom border and the scroll bar; recalculating also rebuilds.
    ''' </summary>
    Protected Sub MeResize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        mViewW = Width
        mViewH = Height - mBorderH - SystemInformation.HorizontalScrollBarHeight
        mRange = New Rectangle(New Point(0, mHeaderH), New Size(Width, mViewH))
        MeRecalc()
    End Sub

    ''' <summary>
    ''' Sets the window length and the scroll range from the recording length. Maximum is length -
    ''' window + mGridT with LargeChange mGridT; a WinForms scroll bar stops at Maximum -
    ''' LargeChange + 1, so the window can reach the end. SmallChange is one pixel of time, 1000 \
    ''' 20 = 50 ms. A recording shorter than the window disables scrolling. It rebuilds whenever a
    ''' length exists.
    ''' </summary>
    Friend Sub MeRecalc()
        mViewT = CInt(mGridT * mViewW / mGridW)

        If sV.TimeALL.TotalMilliseconds > 0 Then
            mSBH.Minimum = 0
            If mViewT < sV.TimeALL.TotalMilliseconds Then
                mSBH.Maximum = sV.TimeALL.TotalMilliseconds - mViewT + mGridT
                mSBH.LargeChange = mGridT
                mSBH.SmallChange = mGridT \ mGridW
                If Not isGo Then
                    mSBH.Enabled = True
                End If
            Else
                mSBH.Value = 0
                mSBH.Enabled = False
            End If
            Rebuild()
        End If
    End Sub

    ''' <summary>
    ''' Enters live mode: disables scrolling, takes the global CAN channel and records the start
    ''' time through isGo.
    ''' </summary>
    Public Function StartReadSock(ByVal _parent As Object) As Boolean
        mSBH.Enabled = False
        CAN = g_can
        isGo = True
        StartSock = True
    End Function

    ''' <summary>
    ''' Leaves live mode but keeps the socket flag, and enables scrolling again.
    ''' </summary>
    Public Function PauseReadSock() As Boolean
        mSBH.Enabled = True
        isPause = True
    End Function

    ''' <summary>
    ''' Stops live mode and clears the socket flag.
    ''' </summary>
    Public Function StopReadSock() As Boolean
        mSBH.Enabled = True
        isStop = True
        StartSock = False
    End Function

    ''' <summary>
    ''' Recording length in ms; scrolling, the wheel and the scroll handler act only when it is
    ''' above zero.
    ''' </summary>
    Friend Sub SetTimeALL(ByVal _ms As Integer)
        sV.TimeALL = TimeSpan.FromMilliseconds(_ms)
    End Sub

    ''' <summary>
    ''' Changes the scale while keeping cursor A at the same screen x, when it lies inside the
    ''' window and no selection is active. The offset grows by (c0 - v0) * (1 - new / old): a cursor
    ''' 10000 ms in, zoomed from 1000 to 500 ms, moves the scroll by 5000 ms, and 10000 * 20 \ 1000
    ''' = 5000 * 20 \ 500 = 200 px. Setting the scroll value first rebuilds at the old scale;
    ''' MeRecalc then rebuilds at the new one.
    ''' </summary>
    Friend Sub SetGridTime(ByVal _time As Integer)
        isPeriod = _time
        If mSelect0 = mSelect1 AndAlso Not mKeySelect AndAlso sV.ms_c0 > sV.ms_v0 AndAlso sV.ms_c0 < sV.ms_v1 Then
            Dim sc As Double = _time / mGridT
            Dim val As Integer = CInt((sV.ms_c0 - sV.ms_v0) * (1 - sc)) + mSBH.Value
            If val < 0 Then
                mSBH.Value = 0
            ElseIf val > mSBH.Maximum Then
                mSBH.Value = mSBH.Maximum
            Else
                mSBH.Value = val
            End If
        End If
        mGridT = _time
        MeRecalc()
        RefreshCursorStates()
    End Sub

    ''' <summary>
    ''' Out-of-range indices are ignored.
    ''' </summary>
    Friend Sub SetPen(ByVal _index As Integer, ByVal _color As Color)
        If _index < 0 OrElse _index > UBound(arrPen) Then Return
        arrPen(_index) = New Pen(_color)
    End Sub

    ''' <summary>
    ''' Pages forward by one view width, clamped at the scroll maximum.
    ''' </summary>
    Friend Sub ViewScreenNext()
        Dim val As Integer = mSBH.Value + mViewT
        If val > mSBH.Maximum Then
            mSBH.Value = mSBH.Maximum
        Else
            mSBH.Value = val
        End If
    End Sub

    ''' <summary>
    ''' Pages back by one view width, clamped at zero.
    ''' </summary>
    Friend Sub ViewScreenPrev()
        Dim val As Integer = mSBH.Value - mViewT
        If val < 0 Then
            mSBH.Value = 0
        Else
            mSBH.Value = val
        End If
    End Sub

    ''' <summary>
    ''' Scrolls so cursor A is centred when the centred window fits inside the recording. Otherwise
    ''' the scroll value is nudged by one, which still raises ValueChanged and a rebuild. Nothing
    ''' happens while cursor A is unset.
    ''' </summary>
    Friend Sub CentrScreenCursor()
        If sV.ms_c0 <= 0 Then Return
        Dim val As Integer = sV.ms_c0 - (mViewT >> 1)
        If val < 0 Then
            mSBH.Value += 1
        ElseIf val + mViewT < sV.TimeALL.TotalMilliseconds Then
            mSBH.Value = val
        ElseIf mSBH.Value > 0 Then
            mSBH.Value -= 1
        Else
            mSBH.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Places cursor A at a wall-clock time measured from the recording's base time; times outside
    ''' the recording are ignored.
    ''' </summary>
    Friend Sub CursorMessageGPS(ByVal dt As DateTime)
        Dim sT As TimeSpan = New TimeSpan(dt.Ticks - Me.sV.TimeNull.Ticks)
        Dim ms As Integer = sT.TotalMilliseconds
        If ms <= 0 OrElse ms >= sV.TimeALL.TotalMilliseconds Then Return
        sV.ms_c0 = ms
        CentrScreenCursor()
    End Sub
#End Region

#Region "Analizer Properties"

#Region "Property Socket"

    Public Property CAN() As Byte
        Get
            Return mCAN
        End Get
        Set(ByVal value As Byte)
            mCAN = value
        End Set
    End Property

    ''' <summary>Запись/чтение периода (округлённое до Integer)</summary>
    Public Property isPeriod() As Integer
        Get
            Return mPeriod
        End Get
        Set(ByVal value As Integer)
            mPeriod = value
        End Set
    End Property

    Public Property HeaderHeight() As Integer
        Get
            Return mHeaderH
        End Get
        Set(ByVal value As Integer)
            mHeaderH = value
        End Set
    End Property

    ''' <summary>Высота области GridH</summary>
    Public ReadOnly Property GridH() As Integer
        Get
            Return mGridH
        End Get
    End Property

    ''' <summary>Ширина области GridW</summary>
    Public ReadOnly Property GridW() As Integer
        Get
            Return mGridW
        End Get
    End Property

    ''' <summary>Низ области BORDER</summary>
    Public Property BorderHeight() As Integer
        Get
            Return mBorderH
        End Get
        Set(ByVal value As Integer)
            mBorderH = value
        End Set
    End Property

    Public Property StartSock() As Boolean
        Get
            Return mStartSock
        End Get
        Set(ByVal value As Boolean)
            mStartSock = value
        End Set
    End Property

    ''' <summary>Время старта  isGo = TRUE</summary>
    Public ReadOnly Property StartTime() As DateTime
        Get
            Return mStartTime
        End Get
    End Property

#End Region

#Region "Property Field"

    ''' <summary>
    ''' Setting True starts live mode with a new start time and a disabled scroll bar; setting False
    ''' has no effect, so isPause or isStop end it.
    ''' </summary>
    Public Property isGo() As Boolean
        Get
            Return mGo
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mStartTime = Now()
                mGo = True
                mSBH.Enabled = False
                mStop = False
            End If
        End Set
    End Property

    ''' <summary>Приостановить isGo</summary>
    Public WriteOnly Property isPause() As Boolean
        Set(ByVal value As Boolean)
            If value Then mGo = False
        End Set
    End Property

    ''' <summary>Остановить isGo</summary>
    Public WriteOnly Property isStop() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                mStop = True
                mGo = False
            End If
        End Set
    End Property

    ''' <summary>Врубаем GRID</summary>
    Public Property ShowGrid() As Boolean
        Get
            Return mGrid
        End Get
        Set(ByVal value As Boolean)
            mGrid = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Seconds of messages Rebuild reads before the window.
    ''' </summary>
    Public Property TimeBefore() As Integer
        Get
            Return mTimeBefore
        End Get
        Set(ByVal value As Integer)
            mTimeBefore = value
        End Set
    End Property

    Public ReadOnly Property GridScale() As Integer
        Get
            Return mGridT
        End Get
    End Property

    ''' <summary>Количество объектов в списке</summary>
    Public Property ItemsCount() As Integer
        Get
            Return mItemsCount
        End Get
        Set(ByVal value As Integer)
            ' Number of rows; the per-object arrays hold 31 entries, and Rebuild and OnPaint loop
            ' over this count.
            mItemsCount = value
        End Set
    End Property

    Public Property TopItemIndex() As Integer
        Get
            Return mTopItem
        End Get
        Set(ByVal value As Integer)
            mTopItem = value
        End Set
    End Property

    Public Property SelectItemIndex() As Integer
        Get
            Return mSelectItemIndex
        End Get
        Set(ByVal value As Integer)
            mSelectItemIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuild and the worker read every message from this object.
    ''' </summary>
    Public WriteOnly Property ReadFile() As clsReadFile
        Set(ByVal v As clsReadFile)
            mRF = v
        End Set
    End Property

    ''' <summary>Устанавливем COLOR CURSOR AB LINE</summary>
    Public WriteOnly Property ColorCursor0() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            mPenC0.Color = value
        End Set
    End Property

    ''' <summary>Устанавливем COLOR CURSOR AB LINE</summary>
    Public WriteOnly Property ColorCursor1() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            mPenC1.Color = value
        End Set
    End Property

    ''' <summary>
    ''' Switches the mouse buttons between cursor placement and area selection.
    ''' </summary>
    Public WriteOnly Property KeySelect() As Boolean
        Set(ByVal value As Boolean)
            mKeySelect = value
        End Set
    End Property


    Public ReadOnly Property ViewTime() As Integer
        Get
            Return mViewT
        End Get
    End Property

    ''' <summary>
    ''' A handler extra equal to 1 &lt;&lt; extra_value, 512 by default, marks a value object in
    ''' Rebuild and the worker.
    ''' </summary>
    Public Property extra_value() As Integer = 9

    Public Property extra_array() As Integer = 11
#End Region

#End Region

    Public Delegate Sub mSBH_Value_CB(ByVal _percent As Integer)
End Class
