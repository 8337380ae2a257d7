Imports System.Runtime.InteropServices

Partial Public Class clsUSB_SysTec

    Protected Enum tUcanVersionType As Short
        kVerTypeUserDll = 1
        kVerTypeSysDrv = 2
        kVerTypeFirmware = 3
    End Enum

    '****************************************************************************/
    Protected Delegate Sub tCallbackFktEx(ByVal tUcanHandle_p As Byte, ByVal dwEvent_p As Integer, ByVal bChannel_p As Byte, ByVal pArg_p As IntPtr)
    ''' <summary>
    ''' The driver keeps function pointers to delegates of these types, so each delegate instance
    ''' must stay reachable while it is registered; the GCHandle fields below do this.
    ''' </summary>
    Protected Delegate Sub tConnectControlFktEx(ByVal dwEvent_p As Integer, ByVal dwParam_p As Integer, ByVal pArg_p As IntPtr)

    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=20)>
    Protected Structure tUcanInitCanParam
        Dim m_dwSize As Integer

        ''' <summary>
        ''' A Byte-based enum, so it marshals as one byte, the same as the BTR and OCR fields.
        ''' </summary>
        Dim m_bMode As tUcanMode

        Dim m_bBTR0 As Byte

        Dim m_bBTR1 As Byte

        Dim m_bOCR As Byte

        Dim m_dwAMR As Integer

        Dim m_dwACR As Integer

        Dim m_dwBaudrate As Integer

        ''' <summary>
        ''' Both buffer sizes are Short, so they cannot exceed 32767; InitCan uses 4096 for each.
        ''' </summary>
        Dim m_wNrOfRxBufferEntries As Short

        Dim m_wNrOfTxBufferEntries As Short
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Protected Structure tUcanMsgCountInfo
        Dim m_wSentMsgCount As Short
        Dim m_wRecvdMsgCount As Short
    End Structure
    '//////////////////////////////////////////////////////////////////////
    '// Structures

#Region "SysTec_Imports"
    Protected Overloads Declare Auto Function UcanGetVersionEx Lib "usbcan32.dll" (ByVal VerType_p As tUcanVersionType) As Integer

    ' // return the current firmware version number
    Protected Overloads Declare Auto Function UcanGetFwVersion Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte) As Integer

    ' // #if defined(_WIN32)... else -> Windows specific functions
    Protected Overloads Declare Auto Function UcanInitHwConnectControlEx Lib "usbcan32.dll" (ByVal fpConnectControlFktEx_p As tConnectControlFktEx, ByVal pCallbackArg_p As IntPtr) As Byte

    Protected Overloads Declare Auto Sub UcanDeinitHwConnectControl Lib "usbcan32.dll" ()

    ''' <summary>
    ''' The handle comes back through the ByRef argument, so m_UcanHandle refers to the device only
    ''' after a call returns 0.
    ''' </summary>
    Protected Overloads Declare Auto Function UcanInitHardwareEx Lib "usbcan32.dll" (ByRef pUcanHandle_p As Byte, ByVal bDeviceNr_p As Byte, <MarshalAs(UnmanagedType.FunctionPtr)> ByVal fpCallbackFktEx_p As tCallbackFktEx, ByVal pCallbackArg_p As IntPtr) As Byte

    Protected Overloads Declare Auto Function UcanGetHardwareInfoEx2 Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByRef pHwInfo_p As tUcanHardwareInfoEx, ByRef pCanInfoCh0_p As tUcanChannelInfo, ByRef pCanInfoCh1_p As tUcanChannelInfo) As Byte

    '/*! \brief Initialize one CAN channel of a CAN interface */
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function initializes a specified CAN channel with the all necessary data like 
    '*  baudrate, acceptance mask and code.
    '*  \attention
    '*  - For USB-CANmodul(1) & Evaluation Board(1) use always this function to init a CAN channel.
    '*  - For DRC200 & USB-CANmodul(2) & Evaluation Board(2) use only only first 5 parameter -  
    '*    for baudrate initialization use UcanSetBaudrateEx(). \n 
    '*    \n
    '*
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface.
    '*  \param pInitCanParam_p Pointer to the tUcanInitCanParam structure holding all relevant initialize data for the CAN interface.
    '*  
    '*  Use:\n
    '*  - BTR0-BTR1 < 0xFFFF 
    '*    resp. if using DRC200 > 0xFFFF to uses btrCtr 
    '*
    '*  - if BTR0-BTR1 > 0xFFFF (DRC200, USB-CANmodul(2) & Evaluation Board(2)) to specify the baudrate by value . You can use any desired baudrate this way.
    '*  - if BTR0-BTR1 != 0 to specify baudrate based on btr coding - see UcanSetBaudrate() 
    '*  - if BTR0-BTR1 = 0 to specify auto-baudrate (DRC200, USB-CANmodul(2) & Evaluation Board(2)). In this  case the baudrate is optional,
    '*  - if BTR0-BTR1 = USBCAN_BAUDEX_AUTO to specify auto-baudrate (DRC200, USB-CANmodul(2) & Evaluation Board(2)). In this  case the baudrate is optional,
    '*
    '*  - AMR = 0xFFFFFFFF (all bits = don't care) and ACR = 0x00000000.
    '*  - For DRC200, USB-CANmodul(2) & Evaluation Board(2) the default values are used on as set using UcanSetAcceptanceEx().
    '*  
    '*
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanInitCanEx2 Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, <[In]> ByRef pInitCanParam_p As tUcanInitCanParam) As Byte


    '/*! \brief Sets the current baudrate for a specified channel. */
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function is only for USB-CANmodul(2).\n
    '*  For more information about baudrate settings see UcanInitCanEx2() and UcanSetBaudrate().\n
    '*  - BTR0-BTR1 < 0xFFFF set the baudrate to the nearest standard value \n
    '*    resp. if using DRC200 > 0xFFFF to uses btrCtr 
    '*  - if BTR0-BTR1 > 0xFFFF for DRC200 set the baudrate according to the selected value.
    '*  - if dwBaudrate_p = 0xFFFFFFFF
    '*
    '*  In this function the baudrate is optional for USB-CANmodul(1), it's only using for USB-CANmodul(2),
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardware()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface or value USBCAN_BROADCAST_CHANNEL for all channel at once
    '*  \param bBTR0_p New value for CAN BTR0 register 
    '*  \param bBTR1_p CAN Bus Timing Register 1 value for sja1000 often used (0x1C)
    '*  \param dwBaudrate_p this parameter (only DRC200 & USB-CANmodul(2) & Evaluation Board(2)) is option using as followed:\n
    '*  - if dwBaudrate_p = 0xFFFFFFFF set the baudrate to the nearest standard value \n
    '*    
    '*  - if dwBaudrate_p > 0 you can use any desired baudrate this way.
    '*  - if dwBaudrate_p = 0 (only DRC200) auto-baudrate.
    '*  
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanSetBaudrateEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, ByVal bBTR0_p As Byte, ByVal bBTR1_p As Byte, ByVal dwBaudrate_p As Integer) As Byte
    '/*! \brief Define filter mask and filter code bits. */
    '/*! \ingroup API_USB */
    ' /*! 
    '*  Define filter mask and filter code bits for acceptance filtering of CAN identifier.
    '*  The default settings are: Acceptance-Mask = 0xFFFFFFFF (don't care) and
    '*  Acceptance-Code = 0x00000000. The default settings will be activated during the call of UcanInitCan().
    '*  \note  
    '*  - This function is only for USB-CANmodul(2), USB-CANmodul-FD & Evaluation Board(2).
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardware()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface or value USBCAN_BROADCAST_CHANNEL for all channel at once
    '*  \param dwAMR_p Acceptance filter mask of USB-CANmodul.
    '*  \param dwACR_p Acceptance filter code of USB-CANmodul.
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanSetAcceptanceEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, ByVal dwAMR_p As Integer, ByVal dwACR_p As Integer) As Byte
    '/*! \brief Resets the CAN interface and clears buffers. */
    '/*! \ingroup API_USB */
    '/*! 
    '*  Cancels ongoing transmissions and clears the CAN receive and transmit buffers
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardware()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface.
    '*  \param dwReserved_p No meaning (set to zero)
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanResetCanEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, ByVal dwReserved_p As Integer) As Byte

    '/*! \brief Read a CAN message from the common receive-buffer.*/
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function requests one received CAN message or status information from the USB-CANmodul(2). 
    '*  If there are no messages available, an appropriate error code is returned.
    '*  This is reversed to UcanReadCanMsg() also reads the status messages from receive-buffer.
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*  \param pbChannel_p Pointer to bChannel
    '*  \param pCanMsg_p   Pointer to CAN message layer structure prepared by the application to hold the received CAN message.
    '*  \param pdwCount_p   Pointer to message counter in structure prepared by the application to indicate
    '*        to indicate the number of avaiable CAN messages in queue after readeing.
    '*
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanReadCanMsgEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByRef pbChannel_p As Byte, <Out(), MarshalAs(UnmanagedType.LPArray, SizeParamIndex:=3)> ByVal pCanMsg_p As tCanMsgStruct(), ByRef pdwCount_p As Integer) As Byte

    '/*! \brief Write CAN message to the common transmit-buffer.*/
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function sends one or more CAN messages to the USB-CANmodul.
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface or value USBCAN_BROADCAST_CHANNEL for all channel at once
    '*  \param pCanMsg_p Pointer to CAN message layer structure containing one or more CAN messages to be sent.
    '*
    '*  \param pdwCount_p   Pointer to message counter (IN = Number of messages to send, OUT = passed messages)
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanWriteCanMsgEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, <[In](), MarshalAs(UnmanagedType.LPArray, SizeParamIndex:=3)> ByVal pCanMsg_p As tCanMsgStruct(), ByRef pdwCount_p As Integer) As Byte

    Protected Overloads Declare Auto Function UcanGetStatusEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, ByRef pStatus_p As tStatusStruct) As Byte

    '//////////////////////////////////////////////////////////////////////
    '// Functions

    '/*! \brief Request the number of CAN messages in the receive and transmit buffer.*/
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function requests the number of CAN messages in the 
    '*  internal receive-buffer ready for reading and the number of messsages left in
    '*  the internal transmission buffer to be sent over CAN, - the values are same as updated by UcanCallbackFktEx_t().
    '*  
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface.
    '*  \param pMsgCountInfo_p   Pointer to tUcanMsgCountInfo to add entries in queue.
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanGetMsgCountInfoEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte, ByRef pMsgCountInfo_p As tUcanMsgCountInfo) As Byte

    '/*! \brief close a CAN channel of the USB-CANmodul. */
    '/*! \ingroup API_USB */
    '/*!
    '*  This function deinitializes the CAN interface.
    '*  The specified CAN communication channel is disconnected
    '*  from the CAN bus and no further messages can be send or
    '*  received. 
    '*
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface.
    '*
    '\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanDeinitCanEx Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte, ByVal bChannel_p As Byte) As Byte

    '/*! \brief Close an already opend USB-CANmodul interface.*/
    '/*! \ingroup API_USB */
    '/*!
    '*  This function releases a previously opened module.
    '*  All resources are freed and the hardware is switched
    '*  off. After calling this function no further CAN action is
    '*  possible.
    '*
    '*  \param UcanHandle_p Handle to open USB-CANmodul interface allocated by UcanInitHardwareEx()
    '*
    ''\return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Protected Overloads Declare Auto Function UcanDeinitHardware Lib "usbcan32.dll" (ByVal UcanHandle_p As Byte) As Byte


#End Region

#Region "module_variables_as_private"

    ''' <summary>
    ''' Keeps the shared connect-control delegate reachable while the driver holds its pointer. The
    ''' first New allocates it and the last Dispose frees it.
    ''' </summary>
    Protected Shared gchUcanConnectControl As GCHandle

    ''' <summary>
    ''' VB Collection is 1-based, so the loops run from 1 To Count. An object is added only after
    ''' InitHardware succeeds. It is removed by Dispose, by a fatal disconnect, or by the
    ''' deinit-hardware event, found there by identity or by handle.
    ''' </summary>
    Protected Shared colUcanHandle As New Collection()
    ' It is recommended use NO static class, otherwise some problems may happen
    ' cases if TWO USBCANmodules are inserted and callng Shutdown then object isidentified on basic of UcanHandle
    ' If someone creates a new object (NO static assign) to a existing USBCANmodule and then Shutdown is teriggered
    ' then the correct object is searched via UcanHandle in colUcanHandle Collection and correct object is found and closed.
    ' Btw. if any member is started callbacks MsgReceived then these callbacks are from diff threads. For example if two
    ' USBCANmodules are inserted then SAME callback is called and in one callback you have UcanHandle to identify a
    ' Module and therefore to identify also the right object for closing. Btw. we do not know if the right object is
    ' closed first or second USBCANmodule is closed via teh object of first changed USBCANmodule

    Protected Shared dwPlugAndPlayCount As Integer = 0

    ''' <summary>
    ''' Shared, so one delegate serves every instance; dwPlugAndPlayCount counts live instances, not
    ''' connected devices.
    ''' </summary>
    Protected Shared pfnUcanConnectControl As New tConnectControlFktEx(AddressOf UcanConnectControl)

    Private m_fIsFinalized As Boolean = False
    Protected m_fIsInitialized As Boolean = False
    Protected m_fHwIsInitialized As Boolean = False
    Protected m_fCh0IsInitialized As Boolean = False
    Protected m_fCh1IsInitialized As Boolean = False

    ''' <summary>
    ''' 0 is the value this class uses for "no device". It is written after Shutdown, Dispose and a
    ''' fatal disconnect. InitHardware overwrites it through ByRef.
    ''' </summary>
    Protected m_UcanHandle As Byte = 0
    ''' <summary>
    ''' One callback delegate per instance. m_gchUcanCallback keeps it alive from InitHardware until
    ''' a failed init, a fatal disconnect or the deinit-hardware event (5) frees it.
    ''' </summary>
    Protected m_pfnUcanCallback As New tCallbackFktEx(AddressOf HandleUcanCallback)
    Protected m_gchUcanCallback As GCHandle
#End Region

    ''' <summary>
    '''  function tConnectControlFktEx_t. This segment is called by the API
    ''' </summary>
    Protected Shared Sub UcanConnectControl(ByVal dwEvent_p As Integer, ByVal dwParam_p As Integer, ByVal pArg_p As IntPtr)
        Console.WriteLine("Event: " + CStr(dwEvent_p) + ", Param: " + CStr(dwParam_p))
        ' Event 8 carries a device handle in dwParam_p and goes only to the instance holding that
        ' handle. Events 6 and 7 raise the shared Connect and Disconnect events.
        If dwEvent_p = 8 Then
            ' parameter contains handle of USB-CAN-Stick
            For Each obj As clsUSB_SysTec In colUcanHandle
                If obj.m_UcanHandle = dwParam_p Then
                    ' Exit Sub stops at the first match; HandleFatalDisconnect removes that object
                    ' from the collection being enumerated.
                    obj.HandleFatalDisconnect(dwParam_p, pArg_p)
                    Exit Sub
                End If
            Next
        ElseIf dwEvent_p = 6 Then
            RaiseEvent ConnectEvent()
        ElseIf dwEvent_p = 7 Then
            RaiseEvent DisconnectEvent()
        End If
    End Sub

#Region "Events"
    Public Event CanMsgReceivedEvent(ByVal bChannel_p As Byte, ByVal tUcanHandle_p As Byte)
    Public Event InitHwEvent(ByVal tUcanHandle_p As Byte)
    Public Event InitCanEvent(ByVal bChannel_p As Byte, ByVal tUcanHandle_p As Byte)
    Public Event StatusEvent(ByVal bChannel_p As Byte, ByVal tUcanHandle_p As Byte)
    Public Event DeinitCanEvent(ByVal bChannel_p As Byte, ByVal tUcanHandle_p As Byte)
    Public Event DeinitHwEvent(ByVal tUcanHandle_p As Byte)
    Public Shared Event ConnectEvent()
    Public Shared Event DisconnectEvent()
    Public Event FatalDisconnectEvent()
    Public Event eventCANhardware As IHwCAN.eventCANhardwareEventHandler Implements IHwCAN.eventCANhardware
    Public Event eventCANreceive As IHwCAN.eventCANreceiveEventHandler Implements IHwCAN.eventCANreceive
#End Region

#Region "Callbacks"
    ''' <summary>
    ''' the user callback function must be as of type tCallbackFktEx
    ''' this function is always called whenever a event is receiving from driver
    ''' </summary>
    Protected Sub HandleUcanCallback(ByVal tUcanHandle_p As Byte, ByVal dwEvent_p As Integer, ByVal bChannel_p As Byte, ByVal pArg_p As IntPtr)
        ' Once IsFinalized is set, driver events are dropped and no events reach the consumer.
        If m_fIsFinalized Then
            Exit Sub
        End If

        ' Event 2 reports received frames. Reads repeat until UcanReadCanMsgEx returns nonzero,
        ' which per its doc happens when no message is left, so one notification can drain several
        ' batches.
        If dwEvent_p = 2 Then
            Dim canMsgs As tCanMsgStruct()

            Dim dwCount As Integer
            Dim Nr As Integer
            Dim bChannelStart As Integer

            ' Upper bound 4 gives 5 elements, so each read asks for at most 5 frames.
            canMsgs = New tCanMsgStruct(4) {}
            dwCount = 0
            Dim iReadResult As Byte = 0
            Nr = 0
            bChannelStart = bChannel_p
            Do
                ' The read writes the channel back through ByRef, so it is reset to the notified
                ' channel before every pass.
                bChannel_p = CByte(bChannelStart)
                ' Checked on every pass so that setting IsFinalized stops a long drain.
                If m_fIsFinalized Then
                    Exit Do
                End If

                ' The loop below treats dwCount as the number of frames stored in canMsgs.
                ' ReadCanMsg sets it to the array length (5) before the call.
                iReadResult = ReadCanMsg(bChannel_p, tUcanHandle_p, canMsgs, dwCount)
                If iReadResult = 0 Then
                    For Nr = 0 To dwCount - 1
                        ' systek callback did not deliver millis stamp, here we make a workaround not to disturb some threading timing conditions
                        RaiseEvent eventCANreceive(tUcanHandle_p, canMsgs(Nr), 0)
                    Next Nr
                Else
                    Exit Do
                End If
            Loop While iReadResult = 0
        Else
            ' 4, 1, 0 and 3 are only forwarded as events; 5 also tears down this object's
            ' registration.
            If dwEvent_p = 4 Then
                RaiseEvent DeinitCanEvent(bChannel_p, tUcanHandle_p)
            ElseIf dwEvent_p = 1 Then
                RaiseEvent InitCanEvent(bChannel_p, tUcanHandle_p)
            ElseIf dwEvent_p = 0 Then
                RaiseEvent InitHwEvent(tUcanHandle_p)
            ElseIf dwEvent_p = 3 Then
                RaiseEvent StatusEvent(bChannel_p, tUcanHandle_p)
            ElseIf dwEvent_p = 5 Then
                ' After event 5 the object's callback handle is released and its collection entry
                ' is dropped. The lookup is by handle, not identity.
                m_gchUcanCallback.Free()
                Dim i, howmany As Integer
                SyncLock colUcanHandle
                    howmany = colUcanHandle.Count
                    For i = 1 To howmany
                        If CType(colUcanHandle.Item(i), clsUSB_SysTec).m_UcanHandle = tUcanHandle_p Then
                            colUcanHandle.Remove(i)
                            Exit For
                        End If
                    Next i
                End SyncLock
                RaiseEvent DeinitHwEvent(tUcanHandle_p)
            End If
        End If
    End Sub

    ''' <summary>
    ''' If an error occurs then user should call Shutdown and Initoverload
    ''' </summary>
    Protected Sub HandleFatalDisconnect(ByVal dwParam_p As Integer, ByVal pArg_p As IntPtr)
        ' Reached from connect-control event 8. Clearing every flag lets InitHardware and InitCan
        ' run their full setup again; they take effect only after the caller reinitializes.
        m_gchUcanCallback.Free()
        m_fHwIsInitialized = False
        m_fCh0IsInitialized = False
        m_fCh1IsInitialized = False
        m_fIsInitialized = False
        Dim i, howmany As Integer
        SyncLock colUcanHandle
            howmany = colUcanHandle.Count
            For i = 1 To howmany
                If colUcanHandle.Item(i) Is Me Then
                    Console.WriteLine("FatalDisconnect: object removed")
                    colUcanHandle.Remove(i)
                    Exit For
                End If
            Next i
        End SyncLock
        ' Cleared after the collection removal, which matches by identity and so does not need the
        ' handle.
        m_UcanHandle = 0
        RaiseEvent FatalDisconnectEvent()
    End Sub
#End Region

#Region "general_functions"

    ''' <summary>
    ''' Create instance of class and all references for passing-by-reference works!
    ''' InitHardware,SetBoudarate & Shutdown must be called
    ''' </summary>
    Public Sub New()
        If dwPlugAndPlayCount = 0 Then
            ' The delegate is held by a GCHandle before its pointer is passed, so it cannot be
            ' collected while the driver may call it.
            gchUcanConnectControl = GCHandle.Alloc(pfnUcanConnectControl, GCHandleType.Normal)
            UcanInitHwConnectControlEx(pfnUcanConnectControl, IntPtr.Zero)
        End If
        ' Incremented for every instance, including ones that never open hardware, because Dispose
        ' decrements it unconditionally.
        dwPlugAndPlayCount += 1
    End Sub


#End Region

#Region "CAN_Init_Functions"
    '/*! \brief Initialize the CAN hardware/driver. */
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function loads the DLL and the kernel driver and
    '*  initializes the USB-CANmodul. Each call will increment a usage
    '*  counter inside the DLL. Therefore each successfull call to 
    '*  UcanInitHardware() should later be followed by a call to UcanDeinitHardware().
    '*  
    '*  If using Plug&Play (default) then with by loading the DLL also the Hardware-Installation is running
    '*  according the Windows Plug&Play model. The callback function of first parameter is called also by 
    '*  Installation process.
    '*
    '*  Using this function start CanInit sequence (event handlers InitHW, InitCan and Status are called after).
    '*
    '*  \param pUcanHandle_p used to identify USBCANmodul at all CAN interface functions
    '*  \param bDeviceNr_p identify USBCANmodul according to  Device Number in USBCAN-Manager, default = defined as USBCAN_DEFAULT_DEVICE_NR . 
    '*  device number = 0 - 254, 255 = use first found device
    '*  \param fpCallbackFkt_p Optional parameter, default = 0, pointer a callback event function defined in
    '*  \param pCallbackArg_p Optional parameter, default = 0
    '*  to identify USBCANmodul nly, no specific device configuration
    '*  is possible. In this case the first device is used.
    '*  \return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Public Function InitHardware(Optional ByVal bDeviceNr_p As Byte = 255) As Byte Implements IHwCAN.InitHardware
        ' 192 and 193 are values this method itself returns from the Catch branches. They let
        ' callers tell the two exceptions apart from driver results.
        Dim tCanStatus As Byte = 0        ' Return value from UcanInitHardware(). USBCAN_SUCCESSFUL if everything is going well

        ' On an already-initialized object, returns 0 without touching the device.
        If Not m_fHwIsInitialized Then
            ' Allocated before the init call because, per the doc comment, the InitHW, InitCan and
            ' Status events follow it.
            m_gchUcanCallback = GCHandle.Alloc(m_pfnUcanCallback, GCHandleType.Normal)
            Try
                tCanStatus = UcanInitHardwareEx(m_UcanHandle, bDeviceNr_p, m_pfnUcanCallback, IntPtr.Zero)
            Catch sehEx As System.Runtime.InteropServices.SEHException
                tCanStatus = 192
            Catch NullHandle As NullReferenceException
                m_fHwIsInitialized = False
                tCanStatus = 193
            End Try
            ' Only a successful device is registered in colUcanHandle. On failure the handle is
            ' freed so a retry allocates a fresh one.
            If tCanStatus = 0 Then
                m_fHwIsInitialized = True
                SyncLock colUcanHandle
                    colUcanHandle.Add(Me)
                End SyncLock
            Else
                m_gchUcanCallback.Free()
            End If
        End If
        Return tCanStatus
    End Function
    '/*! \brief Initialize one CAN channel of a CAN interface */
    '/*! \ingroup API_USB */
    '/*! 
    '*  This function initializes a specified CAN channel with the all necessary data like 
    '*  baudrate, acceptance mask and code, operating mode and others. Therefore with 'btr'
    '*  baudrate defines more options for the cannot protocols and settings.
    '*  
    '*  \param bChannel_p Desired CAN channel, valid values are USBCAN_CHANNEL_CH0 or USBCAN_CHANNEL_CH1
    '*			of a dual channel CAN interface.
    '*  \param wBTR_p is a compined value by two 8-bits BTR values - standard bit timing values
    '*  which is often used for sja1000 like CAN controllers.
    '*  \param dwBaudrate_p is a for channels to identify the baudrate see UcanSetBaudrate()
    '*  \param dwAMR_p 29-bit Acceptance Mask
    '*  \param dwACR_p 29-bit Acceptance Code
    '*  \param bMode_p Operation mode of CAN channel (defined in CanDefinitions.h)
    '*  \param bOCR_p CAN Output Control Register (for some Philips sja1000 like CAN controllers)
    '*  \return Returns USBCAN_SUCCESSFUL or any other error code. 
    '*/
    Public Function InitCan(Optional ByVal bChannel_p As Byte = 0, Optional ByVal wBTR_p As Short = 20, Optional ByVal dwBaudrate_p As Integer = 0, Optional ByVal dwAMR_p As Integer = -1, Optional ByVal dwACR_p As Integer = 0, Optional ByVal bMode_p As Byte = 0, Optional ByVal bOCR_p As Byte = 26) As Byte

        Dim tCanStatus As Byte = 0        ' Return value from UcanInitCanEx(). USBCAN_SUCCESSFUL if everything is going well
        Dim tInitCanParam As tUcanInitCanParam        ' Parameter for UcanInitCanEx2() (baudrate, mode, ...)
        '
        If (bChannel_p = 0 AndAlso Not m_fCh0IsInitialized) OrElse (bChannel_p = 1 AndAlso Not m_fCh1IsInitialized) Then
            ' The driver reads m_dwSize to learn which structure layout it was given.
            ' Marshal.SizeOf derives it from the layout attributes, so it follows field changes.
            tInitCanParam.m_dwSize = System.Runtime.InteropServices.Marshal.SizeOf(tInitCanParam)
            tInitCanParam.m_bMode = CType(bMode_p, tUcanMode)
            ' wBTR_p holds BTR0 in the high byte and BTR1 in the low byte, e.g. &H11C gives BTR0
            ' &H01, BTR1 &H1C. The default 20 (&H14) gives BTR0 0, BTR1 &H14.
            tInitCanParam.m_bBTR0 = CType((wBTR_p >> 8) And &HFF, Byte)
            tInitCanParam.m_bBTR1 = CType(wBTR_p And &HFF, Byte)
            tInitCanParam.m_bOCR = bOCR_p
            ' The default AMR -1 is &HFFFFFFFF, all bits don't care. Together with ACR 0, every
            ' identifier passes.
            tInitCanParam.m_dwAMR = dwAMR_p
            tInitCanParam.m_dwACR = dwACR_p
            tInitCanParam.m_dwBaudrate = dwBaudrate_p
            tInitCanParam.m_wNrOfRxBufferEntries = 4096
            tInitCanParam.m_wNrOfTxBufferEntries = 4096

            tCanStatus = UcanInitCanEx2(Me.m_UcanHandle, bChannel_p, tInitCanParam)
            If tCanStatus = 0 Then
                If bChannel_p = 0 Then
                    Me.m_fCh0IsInitialized = True
                Else
                    Me.m_fCh1IsInitialized = True
                End If
                m_fIsInitialized = True
            End If
        End If

        Return (tCanStatus)
    End Function

    ''' <summary>
    ''' &amp;H11C splits into BTR0 &amp;H01 and BTR1 &amp;H1C. The baudrate stays 0 and the filter
    ''' defaults accept every identifier.
    ''' </summary>
    Public Function InitDefault() As Byte Implements IHwCAN.InitDefault
        ' channel 0, 250 kBit/s
        Return InitCan(0, &H11C)
    End Function
#End Region

#Region "CAN_functions"
    ''' <summary>
    ''' tCanMsgStruct is CAN message structure its ID, message and len
    ''' tCanMsgStruct pCanMsgStruct_p = new tCanMsgStruct
    ''' tCanMsgStruct[] is message, can c language pointer for the struct is also tCanMsgStruct *, for array intiger *
    ''' </summary>
    Private Function ReadCanMsg(ByRef pbChannel_p As Byte, ByVal tUcanHandle_p As Byte, ByRef pCanMsgStruct_p() As tCanMsgStruct, Optional ByRef dwCount_p As Integer = 0) As Byte
        ' On entry the count is the array capacity, which limits how many frames the driver may
        ' store.
        dwCount_p = pCanMsgStruct_p.Length
        Return UcanReadCanMsgEx(tUcanHandle_p, pbChannel_p, pCanMsgStruct_p, dwCount_p)
    End Function

    ''' <summary>
    ''' Sends the whole array. Per the driver doc, dwCount_p comes back as the number of frames
    ''' passed on.
    ''' </summary>
    Public Function WriteCanMsg(ByVal pbChannel_p As Byte, ByRef pCanMsgStruct_p() As tCanMsgStruct, Optional ByRef dwCount_p As Integer = 0) As Byte
        dwCount_p = pCanMsgStruct_p.Length
        Return UcanWriteCanMsgEx(Me.m_UcanHandle, pbChannel_p, pCanMsgStruct_p, dwCount_p)

    End Function

    ''' <summary>
    ''' Always writes to channel 0 of the given handle, not to m_UcanHandle. _arrData is stored in
    ''' the 8-element ByValArray field, so the marshaller expects exactly 8 bytes; _dlc says how
    ''' many are used.
    ''' </summary>
    Public Function SendCanMsg(ByVal handle As Byte, ByVal _id As UInt32, ByVal _FF As Byte, ByVal _dlc As Byte, ByVal _arrData() As Byte) As Byte Implements IHwCAN.SendCanMsg
        Dim s As String = ""
        Dim message(0) As tCanMsgStruct
        With message(0)
            .m_dwID = _id
            .m_bFF = _FF
            .m_bDLC = _dlc
            .m_bData = _arrData
        End With
        ' The log text is built before the write, so it shows the frame as submitted.
        If (logging Or isViewMess) Then s = ">" + PrepareCANmessage(message(0), "#" & handle & "  ")
        SendCanMsg = UcanWriteCanMsgEx(handle, 0, message, 1)
        If isViewMess Then evCAN.CauseEvent_LogMessage(s)
        If logging Then logCanMessage(s, True)
        ' Incremented whatever the driver returns, so it counts attempts, not confirmed frames.
        mess_Tx += 1
    End Function


    ''' <summary>
    ''' Set baudrate of a channel via bit timing value
    ''' Parameter wBTR_p is compined value by two 8-bits BTR values
    ''' </summary>
    Public Function SetBaudrate_chanel(Optional ByVal bChannel_p As Byte = 0, Optional ByVal wBTR_p As Short = 20, Optional ByVal dwBaudrate_p As Integer = 0) As Byte
        ' Same BTR0/BTR1 split as InitCan: &H031C gives BTR0 &H03, BTR1 &H1C.
        Return UcanSetBaudrateEx(m_UcanHandle, bChannel_p, CType((wBTR_p >> 8) And &HFF, Byte), CType(wBTR_p And &HFF, Byte), dwBaudrate_p)
    End Function

    ' same as above, but for channel 0 of the given handle
    Public Function SetBoudrate(ByVal handle As Byte, Optional ByVal wBTR_p As Short = 20, Optional ByVal dwBaudrate_p As Integer = 0) As Byte Implements IHwCAN.SetBoudrate
        Return UcanSetBaudrateEx(handle, 0, CType((wBTR_p >> 8) And &HFF, Byte), CType(wBTR_p And &HFF, Byte), dwBaudrate_p)
    End Function


    ''' <summary>
    ''' The default arguments restore the accept-all filter (AMR &amp;HFFFFFFFF, ACR 0).
    ''' </summary>
    Public Function SetAcceptance(Optional ByVal bChannel_p As Byte = 0, Optional ByVal dwAMR_p As Integer = -1, Optional ByVal dwACR_p As Integer = 0) As Byte
        ' When the acceptance filter masks are set  UcanSetAcceptanceEx, then must be calling after InitCan.
        Return UcanSetAcceptanceEx(m_UcanHandle, bChannel_p, dwAMR_p, dwACR_p)
    End Function

    Public Function GetStatus(ByVal pbChannel_p As Byte, ByRef pStatus_p As tStatusStruct) As Byte
        Return UcanGetStatusEx(m_UcanHandle, pbChannel_p, pStatus_p)
    End Function

    ''' <summary>
    ''' sets the member parameters of wRecvdMsgCount_p and wSentMsgCount_p by values received
    ''' number od sent and received messages
    ''' </summary>
    Public Function GetMsgCountInfo(ByVal bChannel_p As Byte, ByRef wRecvdMsgCount_p As Short, ByRef wSentMsgCount_p As Short) As Byte
        Dim retVal As Byte
        Dim ucanmagtmp As tUcanMsgCountInfo
        retVal = UcanGetMsgCountInfoEx(Me.m_UcanHandle, bChannel_p, ucanmagtmp)
        wRecvdMsgCount_p = ucanmagtmp.m_wRecvdMsgCount
        wSentMsgCount_p = ucanmagtmp.m_wSentMsgCount
        Return retVal
    End Function
    ''' <summary>
    ''' reset the CAN interface and clears buffers.
    ''' reset Condition
    ''' </summary>
    Public Function ResetCan(ByVal pbChannel_p As Byte) As Byte
        ' The driver's reserved argument must be zero.
        Return UcanResetCanEx(m_UcanHandle, pbChannel_p, 0)

    End Function
#End Region

    Public Function GetHardwareInfo(ByRef pHwInfo_p As tUcanHardwareInfoEx, ByRef pCanInfoCh0_p As tUcanChannelInfo, ByRef pCanInfoCh1_p As tUcanChannelInfo) As Byte
        ' The caller must fill each m_dwSize before the call. With Pack:=1, tUcanHardwareInfoEx is
        ' 4+1+1+4+4+4 = 18 bytes.
        pHwInfo_p.m_dwSize = System.Runtime.InteropServices.Marshal.SizeOf(pHwInfo_p)
        pCanInfoCh0_p.m_dwSize = System.Runtime.InteropServices.Marshal.SizeOf(pCanInfoCh0_p)
        pCanInfoCh1_p.m_dwSize = System.Runtime.InteropServices.Marshal.SizeOf(pCanInfoCh1_p)

        Return UcanGetHardwareInfoEx2(Me.m_UcanHandle, pHwInfo_p, pCanInfoCh0_p, pCanInfoCh1_p)
    End Function

    ''' <summary>
    '''  user dll version number
    ''' </summary>
    Public Function GetUserDllVersion() As Integer
        Return UcanGetVersionEx(tUcanVersionType.kVerTypeUserDll)
    End Function

    ''' <summary>
    ''' firmware version number
    ''' </summary>
    Public Function GetFwVersion() As Integer
        Return UcanGetFwVersion(m_UcanHandle)
    End Function

    ''' <summary>
    ''' string for CAN status
    ''' </summary>
    Public Shared Function GetCanStatusMessage(ByVal wCanStatus_p As Short) As String
        ' // USBCAN_CANERR_FW_WARNING & USBCAN_CANERR_OK has been removed
        ' // #warning need to be update in UCan32.dll
        If (wCanStatus_p = 0) Then
            Return "OK"
        ElseIf (wCanStatus_p >= &H200) Then '// Memory test failed
            ' The checks run from high to low, so only the highest threshold reached is reported:
            ' &H11 gives "Bus Off", not "Tx-buffer is full". Negative values, with bit 15 set,
            ' fall through to "Nothing".
            Return ("Memory test failed")
        ElseIf (wCanStatus_p >= &H100) Then '// Register test failed
            Return ("Register test failed")
        ElseIf (wCanStatus_p >= &H80) Then '// Transmit queue is full
            Return ("Transmit queue is full")
        ElseIf (wCanStatus_p >= &H40) Then '// Receive queue overrun
            Return ("Receive queue overrun")
        ElseIf (wCanStatus_p >= &H20) Then '// Receive queue is empty
            Return ("Receive queue is empty")
        ElseIf (wCanStatus_p >= &H10) Then '// Bus Off
            Return ("Bus Off")
        ElseIf (wCanStatus_p >= &H8) Then '// Error Passive
            Return ("Error Passive")
        ElseIf (wCanStatus_p >= &H4) Then '// Warning Limit
            Return ("Warning Limit")
        ElseIf (wCanStatus_p >= &H2) Then '// Rx-buffer is full
            Return ("Rx-buffer is full")
        ElseIf (wCanStatus_p >= &H1) Then '// Tx-buffer is full
            Return ("Tx-buffer is full")
        Else
            Return ("Nothing")
        End If
    End Function

    Public Shared Function GetBaudrateMessage(ByVal bBTR0_p As Byte, ByVal bBTR1_p As Byte) As String
        ' BTR0 goes into the high byte: BTR0 &H03, BTR1 &H1C gives &H031C, 125 kBit/s. A BTR0 of
        ' &H80 or more makes the Short negative, which reports "BTR Ext is used".
        Return (GetBaudrateMessage((CType(bBTR0_p, Short) << 8) + CType(bBTR1_p, Short)))
    End Function

    ''' <summary>
    '''  WARNING results are not the same SysTec
    ''' </summary>
    Public Shared Function GetBaudrateMessage(ByVal wBTR_p As Short) As String
        ' Thresholds run from high to low, so a value between two entries reports the lower
        ' entry's rate: &H0120 is at least &H11C, giving 250 kBit/s.
        If (wBTR_p >= &H672F) Then
            Return ("10 kBit/s")
        ElseIf (wBTR_p >= &H532F) Then
            Return ("20 kBit/s")
        ElseIf (wBTR_p >= &H472F) Then
            Return ("50 kBit/s")
        ElseIf (wBTR_p >= &H432F) Then
            Return ("100 kBit/s")
        ElseIf (wBTR_p >= &H31C) Then
            Return ("125 kBit/s")
        ElseIf (wBTR_p >= &H11C) Then
            Return ("250 kBit/s")
        ElseIf (wBTR_p >= &H1C) Then
            Return ("500 kBit/s")
        ElseIf (wBTR_p >= &H16) Then
            Return ("800 kBit/s")
        ElseIf (wBTR_p >= &H14) Then
            Return ("1 MBit/s")
        Else
            Return ("BTR Ext is used")
        End If
    End Function
    ''' <summary>
    ''' new topic for supports advanced mode for enabeling 
    ''' </summary>
    Public Shared Function GetBaudrateExMessage(ByVal dwBTR_p As Integer) As String
        If dwBTR_p = -1 Then
            Return "auto baudrate"
        ElseIf dwBTR_p >= 7799910 Then
            Return ("20 kBit/s")
        ElseIf dwBTR_p >= 3081318 Then
            Return ("50 kBit/s")
        ElseIf dwBTR_p >= 1508454 Then
            Return ("100 kBit/s")
        ElseIf dwBTR_p >= 1508180 Then
            Return ("125 kBit/s")
        ElseIf dwBTR_p >= 721748 Then
            Return ("250 kBit/s")
        ElseIf dwBTR_p >= 328532 Then
            Return ("500 kBit/s")
        ElseIf dwBTR_p >= 197204 Then
            Return ("800 kBit/s")
        ElseIf dwBTR_p >= 131924 Then
            Return ("1000 kBit/s")
        Else
            Return ("BTR0/BTR1 is used")
        End If
    End Function


    ''' <summary>
    ''' Returns the sum of the driver results, so 0 means every step returned 0. Individual error
    ''' codes cannot be recovered from the sum.
    ''' </summary>
    Public Function Shutdown() As Byte Implements IHwCAN.Shutdown

        Dim retVal As Byte = 0
        SyncLock Me
            Console.WriteLine("Shutdown")
            ' Channels are closed before the hardware, while the handle still refers to the
            ' device.
            If Me.m_fCh0IsInitialized Then
                retVal += UcanDeinitCanEx(Me.m_UcanHandle, 0)
                Me.m_fCh0IsInitialized = False
            End If
            If Me.m_fCh1IsInitialized Then
                retVal += UcanDeinitCanEx(Me.m_UcanHandle, 1)
                Me.m_fCh1IsInitialized = False
            End If
            If Me.m_fHwIsInitialized Then
                Try
                    retVal += UcanDeinitHardware(Me.m_UcanHandle)
                Catch nullEx As NullReferenceException
                    Console.WriteLine("catched NullReferenceException while executing UcanDeinithardware")
                End Try
                Me.m_fHwIsInitialized = False
                ' InitHardware passes m_UcanHandle ByRef, so the next successful init replaces
                ' this 0.
                Me.m_UcanHandle = 0

            End If
        End SyncLock
        Return retVal
    End Function
#Region "smart_properties"

    ''' <summary>
    ''' Setting True makes HandleUcanCallback ignore driver events and ends a receive loop in
    ''' progress. It does not close the device.
    ''' </summary>
    Public Property IsFinalized() As Boolean Implements IHwCAN.IsFinalized
        Get
            Return m_fIsFinalized
        End Get
        Set(ByVal Value As Boolean)
            m_fIsFinalized = Value
        End Set
    End Property
#End Region

End Class
