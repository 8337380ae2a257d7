' Declares the main form's shared state (timers, menu items, toolbar, drawing brushes and pens,
' and counters for a multi-load sequence, auto-hide mode and a small grid view) together with its
' constructor and disposal. Several values are derived from settings in modStartUp when the form
' is created, so those settings must be in place before construction. The constructor builds the
' designer controls first and the added controls second, so the added setup can rely on the
' designer controls already existing.
Imports System
Imports System.Timers
Imports System.Threading
Imports System.Drawing.Color
Imports SyraVik.modStartUp
Imports SyraVik.modOSMC
Imports SyraVik.modMotorola
Imports SyraVik.modSTM8
Imports SyraVik.DeviceMRV
Imports SyraVik.Device_crisModBC3
Imports SyraVik.Device_crisMainControl

Imports SyraVik.clsJson
Imports System.Collections.Generic
Imports SyraVik.clsSQL_CrisDescr
Imports SyraVik.clsSQL_Cris_DAL
Imports SyraVik.clsSQLDatatable


Partial Public Class frmMain

#Region "Property for"

    'property
    '2 - List Devices
    '3 - 123
    '4 - receivehandler
    '5 - log file
    '6 - ML

#End Region

#Region "Var"
    ' Requirements: There is the USB driver and the USB device
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses; a System.Timers.Timer raises
    ''' Elapsed on a thread-pool thread unless a SynchronizingObject is set.
    ''' </summary>
    Friend WithEvents TimerHalfSEC As New System.Timers.Timer
    Dim startNextLoad As Boolean = True
    Dim currentNND As Integer = 0
    Dim stopmultiload As Boolean = False
    Dim loadallnnd As Boolean = False
    Dim multiloadfails As Integer = 0
    Dim skipnnd As Boolean = False
    Dim MLErrorArr As New List(Of Integer)
    Dim EndOfML As Boolean = False
    Dim MLcounter As Integer = 0
    Dim maxErr As Integer = 0
    Dim errCount As Integer = 0
    Dim halfseccount As Integer = 0
    Dim checkisconnected As Boolean = False
    Dim ControlOBJ As New ctrlOBJ
    Dim ControlOBJ2 As New ctrlOBJ
    Dim ControlOBJ3 As New ctrlOBJ
    Dim CheckListOBJ As New listOBJ
    Dim ctrlsendmes As New ctrlSendMsg
    Dim autocorrect_timeout As Integer = 0
    Dim enable_update_tooltip As Boolean = True
    Friend WithEvents MenuItem_AlwaysOnTop As New System.Windows.Forms.MenuItem

#Region "Var-Main"

    Dim m_fIsInitialized As Boolean = False                           ' app has not yet been initialized
    Dim m_f2ndChannel As Boolean = False
    Dim m_fTxEchoMode As Boolean = False

#End Region

    ''' <summary>
    ''' An upper bound of 4 gives five message structures, indexed 0 to 4.
    ''' </summary>
    Dim m_canMsgStruct(4) As clsUSB_SysTec.tCanMsgStruct
    Dim ninaFont_famalyName As String = "Nina"
    Dim ninaFont_emSize As Single = 8.0F
    Dim ninaFont_style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
    Dim ninaFont_gdiCharSet As Byte = modStartUp.gCHARSET
    Dim cris_sec_view As Integer = 0
    ''' <summary>
    ''' Both heights scale with modStartUp.border: with a border of 2, delta_height is 4 and
    ''' fix_height is 4 + 16 = 20, which is ten borders in all.
    ''' </summary>
    Dim delta_height As Integer = 2 * modStartUp.border
    Dim fix_height As Integer = delta_height + 8 * modStartUp.border
    Dim check_nnd_min_lines As Integer = 4
    Dim check_nnd_pix_fix As Integer = 4
    Dim check_nnd_height As Integer = 16
    Dim form_width_borders_sz As Integer = 0
    ''' <summary>
    ''' Field initializers run during construction, so the command and its argument are read from
    ''' modStartUp once, when the form is created, and the raw value is cast to the CommandMessage
    ''' enumeration.
    ''' </summary>
    Dim _command As modCC01.CommandMessage = CType(modStartUp.command_X, modCC01.CommandMessage)
    Dim _arg As Integer = modStartUp.command_Y
    Friend WithEvents TimerCommand As New System.Timers.Timer
    Friend WithEvents toolBar1 As New System.Windows.Forms.ToolBar
    Dim imageList1 As New System.Windows.Forms.ImageList
    Dim keys_view As Integer = 6
    ''' <summary>
    ''' Six keys at 24 pixels each give a width of 144.
    ''' </summary>
    Dim toolbar_width As Integer = keys_view * 24
    Dim toolbar_heigth As Integer = 24
    Dim ButtonKey_APP As String = ""
    ''' <summary>
    ''' The icon is read from an embedded resource during construction; if no resource has that
    ''' name, the stream is Nothing, the Icon constructor throws, and the form cannot be created.
    ''' </summary>
    Dim ICO_APP As New System.Drawing.Icon(Me.GetType().Assembly.GetManifestResourceStream("SyraVik.compare.ico"))
    Friend WithEvents TimerListOBJ As New System.Timers.Timer
    Dim TIME_LISTOBJ_REFRESH As Integer = 200
    Friend WithEvents TimerListNND As New System.Timers.Timer
    Dim TIME_LISTNND_REFRESH As Integer = 2000
    Dim RefreshNND As Boolean = True
    Dim D_state As Integer = 2
    Dim S_state As Integer = 2
    Friend WithEvents Timer_AutoHide As New System.Timers.Timer
    Friend WithEvents Timer_MouseWatch As New System.Timers.Timer
    Dim ModeAH As ModeAutoHide = ModeAutoHide.SHOW
    Dim TIME_SHOW As Integer = 1000
    Dim MIBool As Boolean = True
    Friend WithEvents MenuItem_View As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_AutoHideSettings As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_AutoHideOnOff As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Delay As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_DelayFastest As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_DelayFast As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_DelayNormal As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_DelaySlow As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Speed As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SpeedFastest As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SpeedFast As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SpeedNormal As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SpeedSlow As New System.Windows.Forms.MenuItem
    Dim LogStr As String = ""
    Friend WithEvents TimerLog As New System.Timers.Timer
    ''' <summary>
    ''' The bound of 64 gives 65 elements, indexed 0 to 64.
    ''' </summary>
    Dim arrBootNND_max(64) As Integer
    Dim bbvGridW As Integer = 10
    Dim bbvGridH As Integer = 7
    ''' <summary>
    ''' Shifting left by 2 multiplies by four, so seven pixels per row gives a height of 28.
    ''' </summary>
    Dim bbvHeight As Integer = bbvGridH << 2
    Dim bbvBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
    Dim tbxBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Aqua)
    ''' <summary>
    ''' These are shared system pens, so they must not be disposed by the form.
    ''' </summary>
    Dim bbvGridPen As System.Drawing.Pen = System.Drawing.Pens.DimGray
    Dim bbvTxPen As System.Drawing.Pen = System.Drawing.Pens.Red
    Dim bbvRxPen As System.Drawing.Pen = System.Drawing.Pens.Lime
    Dim bbvMover As Integer = 0
    Dim bbvY As Integer = 0
    Dim bbvDY As Integer = 0
    Dim bbvID As Integer = 0

    'Var Log
    Dim frmMain_LogFile As System.IO.StreamWriter
    'Var Log
#End Region


#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' InitializeComponentAdd runs after InitializeComponent, so its additions can use the designer
    ''' controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeComponentAdd()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is false, the call comes from the finalizer path, and the component
        ' container is left untouched.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Any exception from the base Dispose is caught and discarded, so disposing the form does
        ' not raise an error to the caller.
        Try
            MyBase.Dispose(disposing)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
