Imports System.Runtime.InteropServices

Partial Public Class clsUSB_SysTec
    Implements IDisposable, IHwCAN
    ' The public structures and enumerations
    Public Enum tUcanMode As Byte
        kUcanModeNormal = 0
        kUcanModeListenOnly = 1
        kUcanModeTxEcho = 2
    End Enum

    ''' <summary>
    ''' Pack:=1 puts each field directly after the previous one with no padding, so the layout
    ''' matches the driver's; reordering fields or changing their types changes what the driver
    ''' reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure tUcanChannelInfo

        '* Structure size in bytes (must be filled by caller)        
        Dim m_dwSize As Integer

        '* CAN operation mode
        Dim m_bMode As Byte

        '* CAN BTR0 register (DR400/DRC200 - only) 
        Dim m_bBTR0 As Byte

        '* CAN BTR1 register (DR400/DRC200 - only) 
        Dim m_bBTR1 As Byte

        '* CAN OCR register (DR400/DRC200 - only) 
        Dim m_bOCR As Byte

        '* Acceptance mask for all bits (29-bit extended message frame format) 
        Dim m_dwAMR As Integer

        '* Acceptance code for all bits (29-bit message extended frame format)
        Dim m_dwACR As Integer

        '* Current CAN baudrate in Hz 
        Dim m_dwBaudrate As Integer

        '* Update CanInit status (CanInit-CanDeinit / hotplug) 
        <MarshalAs(UnmanagedType.Bool)>
        Dim m_fCanIsInit As Boolean

        '* Current CAN status
        Dim m_wCanStatus As Short

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure tUcanHardwareInfoEx

        '* Structure size in bytes (must be filled by caller)
        Dim m_dwSize As Integer

        '* USB-CANmodul handle 
        Dim m_UcanHandle As Byte

        '* Device number (only valid for USB-CANmodul) 
        Dim m_bDeviceNr As Byte

        '* Serial number label on the module 
        Dim m_dwSerialNr As Integer

        '* Firmware version number 
        Dim m_dwFwVersionEx As Integer

        '* Product code (see #defines) 
        Dim m_dwProductCode As Integer


    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure tCanMsgStruct
        '* 29-bit identifier (standard frame format only uses bits 0-10) 
        Dim m_dwID As Integer

        '* Message flags (standard / extended) 
        Dim m_bFF As Byte

        '* Data length code 
        Dim m_bDLC As Byte

        '* Data 
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
        Dim m_bData As Byte()

        '* Relative time in 1ms (only if defined USB_SUPPORT_2MESSAGE_CHANNELS is enabled)
        Dim m_dwTime As Integer


        ''' <summary>
        ''' Returns a frame whose 8-byte data buffer is already allocated and whose DLC is 8, so
        ''' callers can fill m_bData by index without allocating it first.
        ''' </summary>
        Public Shared Function CreateInstance(Optional ByVal m_dwID_p As Integer = 0, Optional ByVal m_bFF_p As Byte = 0) As tCanMsgStruct
            Dim instance As tCanMsgStruct

            ' Assigning Nothing zeroes every field, including m_dwTime, before the chosen fields
            ' are set.
            instance = Nothing
            instance.m_bData = New Byte(7) {}

            instance.m_bDLC = 8
            instance.m_bFF = m_bFF_p
            instance.m_dwID = m_dwID_p

            CreateInstance = instance
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure tStatusStruct
        Dim m_wCanStatus As Short
        Dim m_wUsbStatus As Short
    End Structure
#Region "smart_disposable"
    Private disposed As Boolean = False
    Public Sub Dispose() Implements System.IDisposable.Dispose, IHwCAN.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' dwPlugAndPlayCount is shared by all instances. New registers the connect-control callback
    ''' only for the first instance, and here the last instance to be disposed unregisters it and
    ''' frees its GCHandle.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            dwPlugAndPlayCount -= 1
            ' when dwPlugAndPlayCount reachs 0 then UcanDeinitHwConnectControl must be called
            If dwPlugAndPlayCount = 0 Then
                UcanDeinitHwConnectControl()
                gchUcanConnectControl.Free()
            End If
            ' Channels are deinitialized before the hardware, while m_UcanHandle still refers to
            ' the open device.
            SyncLock Me
                If Me.m_fCh0IsInitialized Then
                    UcanDeinitCanEx(Me.m_UcanHandle, 0)
                    Me.m_fCh0IsInitialized = False
                End If
                If Me.m_fCh1IsInitialized Then
                    UcanDeinitCanEx(Me.m_UcanHandle, 1)
                    Me.m_fCh1IsInitialized = False
                End If
                If Me.m_fHwIsInitialized Then
                    Try
                        UcanDeinitHardware(Me.m_UcanHandle)
                    Catch nullEx As NullReferenceException
                        Console.WriteLine("catched NullReferenceException while executing UcanDeinithardware")
                    End Try
                    Dim howmany As Integer
                    Me.m_fHwIsInitialized = False
                    ' Handle 0 marks the object as owning no device. Removing it from
                    ' colUcanHandle stops connect-control events from being routed to it.
                    Me.m_UcanHandle = 0
                    howmany = colUcanHandle.Count
                    For i As Integer = 1 To howmany
                        If colUcanHandle.Item(i) Is Me Then
                            colUcanHandle.Remove(i)
                            Exit For
                        End If
                    Next
                End If
            End SyncLock
        End If

        ' Set after the If, so a second Dispose call skips all of the above and leaves the shared
        ' count alone.
        Me.disposed = True

    End Sub

#End Region
End Class
