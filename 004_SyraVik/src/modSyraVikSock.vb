''' <summary>
''' Settings and frame helpers of the CAN gateway socket (clsSyraVikServer). The gateway connects
''' as a client to PORT_NUM_CAN_SERVER and exchanges 16-byte frames: byte 0 is the CRC-8 of bytes
''' 1 to 15, byte 2 bits 0-1 the port (CAN_PORT - 1), byte 3 the DLC code in its high nibble,
''' bytes 4-7 the id (bit 30 marks a 29-bit id) and bytes 8-15 the data.
''' </summary>
Public Module modSyraVikSock

    ''' <summary>TCP port the gateway connects to; menu # > Port and the Registry key "Port" set it.</summary>
    Public PORT_NUM_CAN_SERVER As Integer = 10002

    ''' <summary>CAN events are also broadcast to the APP socket clients (modSocket, TCP 10000).</summary>
    Friend SOCK_OBJ_BROADCAST As Boolean = True

    ''' <summary>Interface chosen in the CAN combo (-1: all) and module chosen in frmProperties.</summary>
    Friend ID_CAN_INTERFACE As Integer = 0
    Friend ID_NET_INTERFACE As Integer = 0

    Public Enum CAN_PORT As Byte
        CAN1 = 1
        CAN2 = 2
        CAN3 = 3
        CAN4 = 4
    End Enum

    ''' <summary>DLC codes of byte 3 (high nibble): 0-8 data bytes, 9 a remote frame.</summary>
    Public Enum CAN_DLC As Byte
        CANDLC_8BYTES = 8
        CANDLC_CAN_REMOTE = 9
    End Enum

    Private ReadOnly CRC8_TAB As Byte() = MakeCRC8Table()

    Private Function MakeCRC8Table() As Byte()
        Dim tab(255) As Byte
        For i As Integer = 0 To 255
            Dim b(0) As Byte
            b(0) = CByte(i)
            tab(i) = CalculateCRC8(b)
        Next
        Return tab
    End Function

    ''' <summary>
    ''' Table form of modBoot.CalculateCRC8 (polynomial 0x31, MSB first): _len bytes of _buf from
    ''' _start, beginning with _crc.
    ''' </summary>
    Public Function CalculateCRC8_TAB(ByRef _buf() As Byte, ByVal _crc As Byte, ByVal _start As Integer, ByVal _len As Integer) As Byte
        For i As Integer = _start To _start + _len - 1
            _crc = CRC8_TAB(_crc Xor _buf(i))
        Next
        Return _crc
    End Function

End Module
