' Runs the program as a tray icon: it builds the notify icon and its context menu, turns evCAN
' message events into balloon tips and tooltip text, and shows or hides the start window from the
' menu and from left clicks. Balloon requests from evBalloonMessage are posted with BeginInvoke to
' this form's thread before they touch the icon. Initializenotifyicon subscribes to evCAN and
' TaskBarRemoveIcon unsubscribes and disposes the icon, so the two belong together. The menu items
' at indexes 2 and 3 mirror the shared flags isViewMess and isDebug, and their toggle handlers
' keep them in step.
Imports System.Threading
Public Class frmStartPrg
    Public TIME_BALLOON_SHOW As Integer = 5000      ' Time that balloon shows up, in milliseconds
    ''' <summary>
    ''' Both icons are read from embedded resources when the form is created, so a resource name
    ''' that is not found makes construction fail.
    ''' </summary>
    Private mReadyIcon As System.Drawing.Icon = New System.Drawing.Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.SyraVik_full.ico"))
    Private mBusyIcon As System.Drawing.Icon = New System.Drawing.Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.SyraVik_busy.ico"))

    Private WithEvents TimerBalloon As New System.Timers.Timer

    ''' <summary>
    ''' Upper bound 5 gives six slots, filled in menu order from Open to Exit, with index 4 as the
    ''' separator.
    ''' </summary>
    Public mnuItms(5) As MenuItem

    Private WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon

    Friend WithEvents frmTrayStart As System.Windows.Forms.Form
    Public Sub New()
        ' Assigning the WithEvents field binds the handlers that list frmTrayStart.Load and
        ' frmTrayStart.Closing to this same form.
        frmTrayStart = Me       ' Присвоение формы
        Me.InitializeComponent()   '
        Me.Initializenotifyicon()

    End Sub
    ''' <summary>
    ''' Инициализация ТРЕЯ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initializenotifyicon()
        ' These subscriptions are undone in TaskBarRemoveIcon.
        AddHandler evCAN.evPrintMessage, AddressOf EventPrintMessage
        AddHandler evCAN.evBalloonMessage, AddressOf EventBalloonMessage
        ' Иконка в трэе
        NotifyIcon = New System.Windows.Forms.NotifyIcon()
        NotifyIcon.Icon = mReadyIcon

        mnuItms(0) = New MenuItem("Open ...", New System.EventHandler(AddressOf Me.ShowFormSelect))
        mnuItms(0).DefaultItem = True
        mnuItms(1) = New MenuItem("Configuration ...", New System.EventHandler(AddressOf Me.ToggleImageSelect))
        mnuItms(2) = New MenuItem("View Messages", New System.EventHandler(AddressOf Me.ToggleVeiwMess))
        ' The initial check marks copy the shared flags so the menu matches the state at startup.
        mnuItms(2).Checked = isViewMess
        mnuItms(3) = New MenuItem("Debug", New System.EventHandler(AddressOf Me.ToggleDebug))
        mnuItms(3).Checked = isDebug
        mnuItms(4) = New MenuItem("-")
        mnuItms(5) = New MenuItem("Exit", New System.EventHandler(AddressOf Me.ExitSelect))

        Dim mnu As ContextMenu = New ContextMenu(mnuItms)
        NotifyIcon.ContextMenu = mnu

        NotifyIcon.Visible = True
    End Sub
    ''' <summary>
    ''' Сообщение в ТРЕЙ от типа показать сообщение в TRAY
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EventPrintMessage()
        ' Only bold messages reach the tray; prnColor picks the icon, for example "Red" gives
        ' Error and any colour not listed gives Warning.
        If prnBold = True Then
            Dim tt As System.Windows.Forms.ToolTipIcon
            Select Case prnColor
                Case "Red"
                    tt = System.Windows.Forms.ToolTipIcon.Error
                Case "Black"
                    tt = System.Windows.Forms.ToolTipIcon.Info
                Case "Gray"
                    tt = System.Windows.Forms.ToolTipIcon.None
                Case Else
                    tt = System.Windows.Forms.ToolTipIcon.Warning
            End Select
            NotifyIcon.ShowBalloonTip(TIME_BALLOON_SHOW, " ", prnText, tt)
        End If
    End Sub
    ''' <summary>
    ''' потомок для защиты в потоке
    ''' </summary>
    ''' <param name="timeout"></param>
    ''' <param name="tipTitle"></param>
    ''' <param name="tipText"></param>
    ''' <param name="tipIcon"></param>
    ''' <remarks></remarks>
    Public Delegate Sub BalloonMessage_SAFE(ByVal timeout As Integer, ByVal tipTitle As String, ByVal tipText As String, ByVal tipIcon As System.Windows.Forms.ToolTipIcon)
    ''' <summary>
    ''' Вызов потомка для защиты в потоке
    ''' </summary>
    ''' <param name="timeout"></param>
    ''' <param name="tipTitle"></param>
    ''' <param name="tipText"></param>
    ''' <param name="tipIcon"></param>
    ''' <remarks></remarks>
    Private Sub EventBalloonMessage(ByVal timeout As Integer, ByVal tipTitle As String, ByVal tipText As String, ByVal tipIcon As System.Windows.Forms.ToolTipIcon)
        ' BeginInvoke queues the call on the form's thread and returns at once, so a sender on
        ' another thread never touches the NotifyIcon directly.
        Me.BeginInvoke(New BalloonMessage_SAFE(AddressOf BalloonMessage), New Object() {timeout, tipTitle, tipText, tipIcon})
    End Sub
    Private Sub BalloonMessage(ByVal timeout As Integer, ByVal tipTitle As String, ByVal tipText As String, ByVal tipIcon As System.Windows.Forms.ToolTipIcon)
        '
        NotifyIcon.ShowBalloonTip(timeout, tipTitle, tipText, tipIcon)
        ' InStr returns the match position, and any nonzero position counts as True.
        If InStr(tipTitle, "Connect") Then
            ' NotifyIcon.Text holds at most 63 characters: "CAN Ready" plus vbCr take 10, leaving
            ' 53 for the message.
            Me.NotifyIcon.Text = "CAN Ready" + vbCr + Strings.Left(tipText, 53)

            Return

        End If
        If InStr(tipTitle, "Disconnect") Then
            Me.NotifyIcon.Text = "CAN Ready"

            Return
        End If

    End Sub
    ''' <summary>
    ''' При закрытии ТТРЕЙ иконка дропаеться и все освобаждаем
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub TaskBarRemoveIcon()
        ' Handlers are detached before disposal so later evCAN messages cannot reach the disposed
        ' icon.
        RemoveHandler evCAN.evPrintMessage, AddressOf EventPrintMessage
        RemoveHandler evCAN.evBalloonMessage, AddressOf EventBalloonMessage

        ' Удаляем иконку в трэе
        NotifyIcon.Dispose()
    End Sub
    ''' <summary>
    ''' Меняем видимость на открыть форму 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ShowFormSelect(ByVal sender As Object, ByVal e As EventArgs)
        ' Always shows the window, while a left click in NotifyIcon_MouseDown flips bShow instead.
        bShow = True
        StartForm_Visible(bShow)
    End Sub

    Public Sub ToggleVeiwMess(ByVal sender As Object, ByVal e As EventArgs)
        ' Переносим в отдельно процедуру
        isViewMess = Not isViewMess
        mnuItms(2).Checked = isViewMess
    End Sub
    Public Sub ToggleDebug(ByVal sender As Object, ByVal e As EventArgs)
        ' Переносим в отдельно процедуру
        isDebug = Not isDebug
        mnuItms(3).Checked = isDebug
    End Sub
    ''' <summary>
    ''' ВЫХОД покидаем программу
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ExitSelect(ByVal sender As Object, ByVal e As EventArgs)
        StartForm_Close()
    End Sub
    ''' <summary>
    ''' Замена иконки
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ToggleImageSelect(ByVal sender As Object, ByVal e As EventArgs)
        ' The Configuration menu item lands here; it only picks icon and tooltip from bBysy, busy
        ' when True and ready otherwise.
        If bBysy = True Then
            Me.NotifyIcon.Icon = mBusyIcon
            Me.NotifyIcon.Text = "CAN busy"
        Else
            Me.NotifyIcon.Icon = mReadyIcon
            Me.NotifyIcon.Text = "CAN Ready"
        End If

    End Sub
    Private Sub NotifyIcon_BalloonTipShown(ByVal sender As Object, ByVal e As EventArgs) Handles NotifyIcon.BalloonTipShown
    End Sub
    Private Sub NotifyIcon_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NotifyIcon.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Each left press flips visibility, so two presses return the window to its earlier
            ' state.
            bShow = Not bShow
            StartForm_Visible(bShow)
        End If
    End Sub

    Private Sub frmTrayStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, frmTrayStart.Load

    End Sub
    Private Sub frmTrayStart_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing, frmTrayStart.Closing
    End Sub
    Private Sub notifyicon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Позиционирование
    ''' </summary>
    Friend Sub PictureBox1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        command_X = eventArgs.X
        command_Y = eventArgs.Y
        ' The command fires only when both coordinates are nonzero; a move at (0, 12) still
        ' updates command_X and command_Y but raises nothing.
        If command_X <> 0 AndAlso command_Y <> 0 Then
            evCAN.CauseEvent_CommandStart()

        End If

    End Sub
End Class
