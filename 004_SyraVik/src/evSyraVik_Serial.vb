''' <summary>
''' Message ids handed to evCAN.CauseEvent_evSyraVik_Serial; frmMain's evCAN_MessInfo reads the
''' serial answer (&amp;H10000000) as a node's connect (serial, maker, MCU, OBJs, model).
''' </summary>
Public Module evSyraVik_Serial
    Public Enum enumkey As Integer
        DB1xx = &H10000000
    End Enum
End Module
