''' <summary>
''' SAE J1939 gateway helpers (frmSendMessage: "Convert ID to SAE").
''' </summary>
Public Module SyraVik_J1939
    ''' <summary>
    ''' The SyraVik message code of an id (bits 13 and up, the part g_mess keeps; node and channel
    ''' dropped) as the 16 bits the gateway puts above the PGN.
    ''' </summary>
    Public Function ChangeID(ByVal _id As UInt32) As UInt16
        Return CUShort((_id >> 13) And &HFFFFUI)
    End Function
End Module
