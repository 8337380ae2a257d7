''' <summary>
''' A tool window holding one ctrlOBJ for object _obj of node _nnd on bus _can (listOBJ, frmMain's
''' position loader). Its key "CCNNOO" (hex) names it in the .objp position files.
''' </summary>
Public Class frmOBJ

    Private mKey As String

    ''' <summary>
    ''' _visibleMark shows the name box; _ready tags the window "ready", the anchor listOBJ and
    ''' frmSendMessage place new windows against.
    ''' </summary>
    Public Sub New(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte, ByVal _visibleMark As Boolean, ByVal _ready As Boolean)
        InitializeComponent()
        mKey = modMCS51.byteHEX(_can) & modMCS51.byteHEX(_nnd) & modMCS51.byteHEX(_obj)
        ctrlOBJ1.isClosing = True
        ctrlOBJ1.VisibleMark = _visibleMark
        ctrlOBJ1.Initialize(_can, _nnd, _obj)
        ClientSize = ctrlOBJ1.Size
        Text = ctrlOBJ1.Text
        If _ready Then
            Tag = "ready"
            READY_OBJECT_EXIST = True
        End If
        AddHandler evCAN.evNewPosition, AddressOf evNewPosition
    End Sub

    Public ReadOnly Property ControlOBJ() As ctrlOBJ
        Get
            Return ctrlOBJ1
        End Get
    End Property

    Public Property Mark() As String
        Get
            Return ctrlOBJ1.Mark
        End Get
        Set(ByVal value As String)
            ctrlOBJ1.Mark = value
        End Set
    End Property

    Public Property Help() As String
        Get
            Return ctrlOBJ1.Help
        End Get
        Set(ByVal value As String)
            ctrlOBJ1.Help = value
        End Set
    End Property

    Private Sub evNewPosition(ByVal vobj As String, ByVal left As Integer, ByVal top As Integer)
        If vobj <> mKey Then Return
        If InvokeRequired Then
            BeginInvoke(New Action(Of String, Integer, Integer)(AddressOf evNewPosition), vobj, left, top)
            Return
        End If
        Location = New Point(left, top)
    End Sub

    ''' <summary>One line of the .objp file, as mnuObjectLoadPos_Click reads it back.</summary>
    Private Sub ctrlOBJ1_ev_SavePosition() Handles ctrlOBJ1.ev_SavePosition
        SavePositionOBJ(mKey & char_def & Left & char_def & Top & char_def & IIf(TopMost, 1, 0) & char_def & IIf(Opacity < 1, 1, 0))
    End Sub

    Private Sub ctrlOBJ1_ev_Close() Handles ctrlOBJ1.ev_Close
        Close()
    End Sub

    Private Sub ctrlOBJ1_ev_OnTop(ByVal _OnTop As Boolean) Handles ctrlOBJ1.ev_OnTop
        TopMost = _OnTop
    End Sub

    Private Sub ctrlOBJ1_ev_Opacity(ByVal _Opacity As Double) Handles ctrlOBJ1.ev_Opacity
        Opacity = _Opacity
    End Sub

    Private Sub frmOBJ_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler evCAN.evNewPosition, AddressOf evNewPosition
    End Sub

End Class
