''' <summary>
''' A message-list subclass that rebuilds its columns, and a map form that builds its two child
''' controls at run time. Initilize creates a TrackViewMap from the cache path and track layer size
''' and docks it in Panel2. It then creates the message list bound to that same map, docks it in
''' Panel1 and reloads the map. A flag makes later calls return False without touching the controls.
''' Dragging the splitter puts the map into its timer resize mode.
''' </summary>
Public Class MessagesListView
    Inherits SyraVik.map.MessagesListView

    Public Sub New(trackmap As SyraVik.map.TrackViewMap)
        MyBase.New(trackmap)
    End Sub

    Protected Overrides Sub OnBuildColumns()

        ' Existing columns are cleared first, so a repeated build starts from an empty column set.
        If Columns.Count > 0 Then
            Columns.Clear()

        End If
        MyBase.OnBuildColumns()

    End Sub

    Protected Overrides Sub OnFillListViewItem(lvi As System.Windows.Forms.ListViewItem, data As SyraVik.map.protocols.PS.GPRS_PACKET, utc As Date)
        MyBase.OnFillListViewItem(lvi, data, utc)

    End Sub

End Class
''' <summary>
''' Форма карты
''' </summary>
''' <remarks></remarks>
Partial Public Class MapForm

    Private m_mapcontrol As map.TrackViewMap = Nothing
 
    Private m_IsInitilized As Boolean = False

    Private WithEvents MessagesListView1 As MessagesListView

    ''' <summary>
    ''' Returns True only on the call that completes setup.
    ''' </summary>
    Public Shadows Function Initilize(cachePath As String, TrackLayerSize As Integer) As Boolean
        If (m_IsInitilized) Then
            Return False
        End If

        ' A previous call that did not complete may have left its controls in the panels.
        If MessagesListView1 IsNot Nothing Then
            SplitContainer1.Panel1.Controls.Remove(MessagesListView1)
            MessagesListView1.Dispose()
            MessagesListView1 = Nothing
        End If
        If m_mapcontrol IsNot Nothing Then
            SplitContainer1.Panel2.Controls.Remove(m_mapcontrol)
            m_mapcontrol.Dispose()
            m_mapcontrol = Nothing
        End If

        m_mapcontrol = New map.TrackViewMap(cachePath, TrackLayerSize)
        m_mapcontrol.Name = "Map"

        m_mapcontrol.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(m_mapcontrol)

        ' The list takes the map instance, so the map has to be created before it.
        MessagesListView1 = New MessagesListView(m_mapcontrol)
        Me.MessagesListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessagesListView1.Location = New System.Drawing.Point(0, 0)
        Me.MessagesListView1.Name = "MessagesListView1"
        Me.MessagesListView1.Size = New System.Drawing.Size(660, 112)
        Me.MessagesListView1.TabIndex = 0
        Me.MessagesListView1.UseCompatibleStateImageBehavior = False


        SplitContainer1.Panel1.Controls.Add(Me.MessagesListView1)


        m_mapcontrol.ReloadMap()

        ' The flag is set last, so if anything above throws it stays False and a retry first
        ' removes the leftover controls.
        m_IsInitilized = True
        Return m_IsInitilized
    End Function

    Public ReadOnly Property IsInitilized As Boolean
        Get
            Return m_IsInitilized
        End Get
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DoubleBuffered = True
    End Sub

    Private Sub SplitContainer1_SplitterMoving(sender As System.Object, e As System.Windows.Forms.SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        m_mapcontrol.TimerModeResize = True
    End Sub

End Class
