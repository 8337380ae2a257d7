' Stands in for CAN hardware by passing traffic through a socket server instead of a device. The
' constructor starts a background thread at once. That thread creates the clsSyraVikServer, calls
' Listen, and then polls every 200 ms until bDispose is set or the server reference is cleared.
' Outgoing frames from SendCanMsg go nowhere directly; they are raised as eventCANsend for a
' subscriber to forward. The status properties read through to the server by mHandle and return
' their type's default while no server exists.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Newtonsoft.Json

Module modHwCAN
    Public WithEvents hwCAN As clsHwCAN
    ' eventCANhardware codes (frmMain tests them raw: 6 no action, 7 and 8 clear the node list)
    Public Enum enumHandleEvent
        evCrash = 6
    End Enum
    Public Enum eventTypeCAN
        STOP_CAN = 7
        DISCONNECT_DEVICE_CAN = 8
    End Enum
End Module

Public Class clsHwCAN
    Implements IHwCAN, IDisposable

    ''' <summary>
    ''' Index passed to every server status lookup below; nothing in this class assigns it, so it
    ''' keeps its default of 0.
    ''' </summary>
    Private mHandle As Integer


    Dim listenerCAN As System.Net.Sockets.TcpListener
    Dim listenerThreadCAN As Thread

    Public Sub New()
        ' The server is created on this thread, not in New, so right after construction Server and
        ' the status properties may still see mServer as Nothing.
        listenerThreadCAN = New Thread(AddressOf DoListenCAN)
        listenerThreadCAN.Name = "SyraVik Thread >>> SOCKET CAN SERVER"
        listenerThreadCAN.Start()
    End Sub

#Region "Eigene Eigenschaften"

    ''' <summary>
    ''' Assigned only on the listener thread in DoListenCAN, so code on other threads must allow for
    ''' Nothing.
    ''' </summary>
    Private WithEvents mServer As clsSyraVikServer

    ''' <summary>Referenz auf SERVER</summary> 
    Public ReadOnly Property Server As clsSyraVikServer
        Get
            Return mServer
        End Get
    End Property

#End Region

#Region "Events"
    ''' <summary>Neue Nachricht empfangen</summary> 

    Public Event eventCANreceive As IHwCAN.eventCANreceiveEventHandler Implements IHwCAN.eventCANreceive

    ''' <summary>SyraVikServer</summary> 
    Public Event eventCANsend(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, ByRef _arr As Byte())

    Public Event eventCANhardware As IHwCAN.eventCANhardwareEventHandler Implements IHwCAN.eventCANhardware

#End Region

#Region "SERVER emulator"

    ''' <summary>
    ''' With no device to configure, the init and baud rate calls report 0 for every argument.
    ''' </summary>
    Public Function InitDefault() As Byte Implements IHwCAN.InitDefault
        Return 0
    End Function
    Public Function InitHardware(Optional ByVal bDeviceNr_p As Byte = 255) As Byte Implements IHwCAN.InitHardware
        Return 0
    End Function

    Public Function SetBoudrate(ByVal handle As Byte, Optional ByVal wBTR_p As Short = 20, Optional ByVal dwBaudrate_p As Integer = 0) As Byte Implements IHwCAN.SetBoudrate
        Return 0
    End Function

    Public Function SendCanMsg(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, _arr As Byte()) As Byte Implements IHwCAN.SendCanMsg
        ' The frame goes unchanged to eventCANsend subscribers; no return value is set, so callers
        ' get 0.
        RaiseEvent eventCANsend(_can, _id, _FF, _dlc, _arr)
    End Function

    Private Sub DoListenCAN()
        Try
            mServer = New clsSyraVikServer
            ' Listen runs before the loop; the loop does no work itself and only keeps the thread
            ' alive, checking bDispose and mServer every 200 ms.
            mServer.Listen()

            Do Until bDispose
                If mServer Is Nothing Then Exit Do
                If bDispose Then Exit Do
                Thread.Sleep(200)
            Loop
        Catch ex As Exception
            ' Any exception from creating or running the server lands here; after a one-second
            ' pause the thread returns and is not restarted.
            Thread.Sleep(1000)
        End Try
    End Sub

    Public Function Shutdown() As Byte Implements IHwCAN.Shutdown
        ' Nothing converts to 0 for a Byte, so Shutdown always reports 0.
        Return Nothing
    End Function

    Public Overloads Sub Dispose() Implements IHwCAN.Dispose, IDisposable.Dispose
        ' Dispose(True) only marks the instance as disposed before finalization is suppressed.
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
#End Region

    Protected disposed As Boolean = False
    Protected m_fIsFinalized As Boolean = False
    ' Überladenes Dispose. Mit diesem Dispose
    ' können wir zwischen dem Aufrufer
    ' und dem automatischen Garbage Collection-Dispose unterscheiden, da der
    ' Schalter disposing dies tut.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Nicht verwaltete und verwaltete Ressourcen freigeben
        If Not disposed Then
            ' Verwaltete Ressourcen freigeben
            If disposing Then
            End If
        End If
        ' Set whether or not disposing is true, so a repeated call changes nothing; IsFinalized is
        ' a separate flag that only its setter changes.
        disposed = True
    End Sub
#Region "eigene Funktionen"
    Public ReadOnly Property MessBalance As Int32
        Get
            ' Return Nothing yields 0 here; the same pattern below yields 0 for the Byte
            ' properties and False for isConnected.
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer(mHandle)
        End Get
    End Property

    Public ReadOnly Property MessLost As UInt32
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.MessLost(mHandle)
        End Get
    End Property


    Public ReadOnly Property RxMbxFree As Byte
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.RxMbxFree(mHandle)
        End Get
    End Property

    Public ReadOnly Property TxMbxFree As Byte
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.TxMbxFree(mHandle)
        End Get
    End Property

    Public ReadOnly Property TxErrCount As Byte
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.TxErrCount(mHandle)
        End Get
    End Property

    Public ReadOnly Property RxErrCount As Byte
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.RxErrCount(mHandle)
        End Get
    End Property

    Public ReadOnly Property StatusCAN As Byte
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.StatusCAN(mHandle)
        End Get
    End Property
    Public ReadOnly Property isConnected As Boolean
        Get
            If mServer Is Nothing Then
                Return Nothing
            End If
            Return mServer.isConnected(mHandle)
        End Get
    End Property
    ''' <summary>Wurde HwCAN final entsorgt?</summary> 
    Public Property IsFinalized As Boolean Implements IHwCAN.IsFinalized
        Get
            Return m_fIsFinalized
        End Get
        Set(value As Boolean)
            m_fIsFinalized = value
        End Set
    End Property
#End Region

End Class
