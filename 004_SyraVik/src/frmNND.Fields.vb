' Holds the per-instance state of the frmNND form and its constructor. The constructor records the
' bus, node and CRIS bytes and the optional tab index. It then copies the bus and node into the
' event arguments object and bootINFO before the designer controls are built. Dispose releases the
' designer component container before the base form cleans up.
Imports SyraVik.SyraVikEvents
Imports SyraVik.NND
Imports SyraVik.MPC
Imports SyraVik.NNDdefault
Imports SyraVik.frmSyraVikBase
Imports SyraVik.tabProgrammsBoot

Imports System
Imports System.Threading
Imports System.ComponentModel

Imports System.Data


Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

    Private newNND As Byte = &HFF
    Private idNND As Integer = 0
    Private MNupdated As Boolean = False
    Private RegistrationState As String = ""
    Private InitAction As String = ""
    Private tickRegistratioCounter As Integer = 0
    Private Date01updated As Boolean = False
    Private Date02updated As Boolean = False
    Private needRegistration As Boolean = False

    Private prevserial As String = ""

    Private isBoot As Boolean = False
    Private isISP As Boolean = False

    Private virtualNND As Boolean = False

    Private bootPathBOOT As String = ""
    Private bootPathAPP As String = ""
    Private bootPathHASH As String = ""
    Private bootFLASHUtil As String = ""

    Private ControlOBJ As New ctrlOBJ
    Private ControlOBJ2 As New ctrlOBJ
    Private ControlOBJ3 As New ctrlOBJ
    Private WithEvents CheckListOBJ As New listOBJ

    Private ds_XAF As New DataSet
    Private dt_XAF As New DataTable("XAF")
    Private dgs As New DataGridTableStyle

    Private ea As New EventsArgs(0)

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread rather than the UI thread, so any
    ''' handler that touches controls has to marshal back to the form.
    ''' </summary>
    Private WithEvents TimerListOBJ As New System.Timers.Timer

    Private TIME_LISTOBJ_REFRESH As Integer = 200

    Private menu_mkey As Boolean = False
    Private btnBootEventKey As Integer = 0

    Public Sub New(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, Optional ByVal _tab As Integer = -1)
        ' Dieser Aufruf ist für den Designer erforderlich.
        mCAN = _can : mNND = _nnd : mCRIS = _cris : mTAB = _tab
        nndfilter = mNND

        ' The event arguments get the identifiers before InitializeComponent, so anything that
        ' reads them during designer initialisation already sees these values.
        ea.CAN = mCAN
        ea.NND = mNND
        ea.CRIS = mCRIS

        bootINFO.CAN = mCAN
        bootINFO.NND = mNND

        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is False on the finalizer path, where managed objects must not be
        ' touched, and components stays Nothing unless the designer created component-owned items.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Dim objTO As Boolean = False

#Region "   Properties  "

    ''' <summary>
    ''' Captured when the form object is constructed, because field initialisers run before the
    ''' constructor body.
    ''' </summary>
    Private _TimeStart As DateTime = Now

#End Region
End Class
