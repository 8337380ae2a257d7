''' <summary>
''' Declares a CAN adapter contract: hardware initialisation, per-channel bit rate, frame sending
''' and shutdown, with status changes and received frames reported through the two events.
''' </summary>
Public Interface IHwCAN

  Event eventCANhardware(ByVal _can As Byte, ByVal _event As Integer)
  Event eventCANreceive(ByVal _can As Byte, ByRef _sCAN As clsUSB_SysTec.tCanMsgStruct, ByVal _info As UInt32)

  Function InitHardware(Optional ByVal bDeviceNr_p As Byte = 255) As Byte
  Function InitDefault() As Byte

  ''' <summary>
  ''' Default 20 equals USBCAN_BAUD_1MBit.
  ''' </summary>
  Function SetBoudrate(ByVal _can As Byte, Optional ByVal wBTR_p As Short = 20, Optional ByVal dwBaudrate_p As Integer = 0) As Byte

  Function SendCanMsg(ByVal _can As Byte, ByVal _id As UInt32, ByVal _FF As Byte, ByVal _dlc As Byte, ByVal _data() As Byte) As Byte

  Function Shutdown() As Byte

  Sub Dispose()
  Property IsFinalized() As Boolean

End Interface
