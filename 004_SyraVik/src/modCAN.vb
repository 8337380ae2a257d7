' Defines the identifiers, shared state and helpers used to build and take apart 29-bit extended
' CAN identifiers. A message code occupies bit 13 and up, a node number sits at bits 5 to 12, and
' twice a CRIS value fills the low bits; object messages move the destination node to bits 13 to
' 20. Callers stage outgoing payload bytes in the shared eight-byte buffer and hand text to the UI
' through shared print fields plus an event. Received frames are formatted as a log line that
' includes the time since the previous formatted frame.
Option Explicit On
Option Strict On

Public Module modCAN

    Public Const NND_ME As Byte = &HFE
    Public Const NND_BB As Byte = &HFA
    Public Const NND_BB1 As Byte = &HFA
    Public Const NND_BB2 As Byte = &HFB
    Public Const NND_MTV As Byte = &HDE
    Public Const NND_MTV1 As Byte = &HDE
    Public Const NND_MTV2 As Byte = &HDD
    Public Const NND_TypeC As Byte = &HFC
    Public Const NND_TypeC1 As Byte = &HFD
    Public Const NND_TypeC2 As Byte = &HFC
    Public Const NND_TypeG As Byte = &HD7
    Public Const NND_TypeG1 As Byte = &HD8
    Public Const NND_TypeG2 As Byte = &HD7

    Public Const NND_TBK0 As Byte = &HC0
    Public Const NND_KC As Byte = &HE0

    Public Const cwaitDefault As Integer = 1000
    Public Const cwaitShort As Integer = 100
    Public Const cwaitDebug As Integer = 600000

    Friend temp_id As UInteger
    Friend temp_data As Byte
    Friend can_busy As Boolean
    Friend dTime As Integer
    Public bTimeOut As Boolean
    Public bCANserver As Boolean
    Public byteWaitRequest As Byte
    Public mess_Rx As Integer
    Public mess_Tx As Integer
    Public peak_Rx As Integer
    Public peak_Tx As Integer
    Public g_bCAN2B As Boolean
    Public g_dlc As Byte
    Public g_HexFile As String
    Public g_BootFile As String
    Public g_HashFile As String
    Public g_FLASHUtil As String
    Public g_PathDeviceDataBase As String
    Public prnText As String
    Public prnColor As String
    Public prnBold As Boolean

    ''' <summary>
    ''' Selects bits 21 through 28 of a 29-bit identifier.
    ''' </summary>
    Public Const MASK_SyraVik_ID1 As Integer = &H1FE00000
    ''' <summary>
    ''' &amp;H10 &lt;&lt; 24 is &amp;H10000000, the same value as messSyraVik_Info.InfoNND.
    ''' </summary>
    Public Const SyraVik_ID1_INFO As Integer = &H10 << 24 '268 435 456

    Private lastTime As Integer

    Public waitDefault As Double = cwaitDefault
    Public waitShort As Double = cwaitShort

    Friend can_arr(7) As Byte

    Public bScanAllModules As Boolean = False
    Public bResvMess As Boolean = False
    Public bExxMess As Boolean = False
    Public bExxTO As Boolean = False

    Public g_can As Byte = 1
    Public g_arrData(7) As Byte

    ''' <summary>
    ''' _WARNING doubles as the "no CRIS given" marker in set_ID, and _OK is what find_CRIS returns
    ''' when no range matches.
    ''' </summary>
    Public _OK As Byte = 0
    Public _ERR As Byte = 1
    Public _WARNING As Byte = 255
    Public _ME As Byte = NND_ME
    Public _ALL As Byte = 255

#Region " ======================== CAN.id MESSAGE ====================="
    <CLSCompliant(False)> _
    Public Enum ALARM_ENUM
        _Disconnect = 1
        _Power = 2

        _Tick = &HFF
    End Enum
#End Region
#Region "===================================== DEFINE ID & LETTER ========================================"
    Public Enum Request
        connect = &H55
        disconnect = &HAA
        set_DPTR = &H20
        firmware = &H38
        counter = &H53
        eraseBlocks = &HEE
        AtmelBoot = &HF8
        jmpAdr = &HFA
    End Enum

    <CLSCompliant(False)> _
    Public Enum TypeFlash
        _FLASH = 0
        _EEPROM = 1
        _XAF = 2

        _I2C = 16
        _SPI = 17
    End Enum

#End Region
#Region "================================== MESSAGE LETTER UPD =================================="
    ''' <summary>
    ''' Shifts bind tighter than Or, so ColumnLatches is &amp;H10000 Or &amp;H2000 = &amp;H12000;
    ''' the bit-13 flag separates a Command from its StreamIn. Boot and BootComm share &amp;H400000.
    ''' </summary>
    Public Enum messSyraVik
        Alarm = &H1 << 14
        Request = &H4 << 14
        ColumnLatches = &H4 << 14 Or &H1 << 13

        SPI_StreamIn = &H8 << 14
        SPI_Command = &H8 << 14 Or &H1 << 13

        LCD_StreamIn = &H9 << 14
        LCD_Command = &H9 << 14 Or &H1 << 13

        'Applications
        Application = &H20 << 16
        APP_Restart = &H1FF << 13
        APP_SetTimeDate = &H19B << 13

        Boot = &H40 << 16
        BootComm = &H40 << 16
        BootBuff = &H60 << 16

        OBJ = &H200 << 16

        Stream = &H400 << 16
    End Enum

    ''' <summary>
    ''' Entries add an index shifted by 13 to InfoNND, so HwInfo is &amp;H10000000 Or &amp;H8000 =
    ''' &amp;H10008000.
    ''' </summary>
    Public Enum messSyraVik_Info
        InfoNND = &H10000000 ' 268 435 456
        NameNND = InfoNND Or &H1 << 13
        HwInfo = InfoNND Or &H4 << 13
        SysInfo = InfoNND Or &H6 << 13
        AppInfo = InfoNND Or &H8 << 13
        Visual = InfoNND Or &HA << 13

        BootInfo = InfoNND Or &HC << 13
        BootMID0 = &H10020000
        BootMID1 = &H10022000
        BootDate0 = &H10040000
        BootDate1 = &H10042000

        'OBJECT
        InfoOBJ = &H10200000
        ''' <summary>
        ''' Each object range spans &amp;H200000 identifiers, so NameOBJ starts at &amp;H10400000
        ''' and BitsOBJ at &amp;H10600000; g_mess_obj recovers a range start by clearing the low 21
        ''' bits. &amp;H10C00000 is not assigned here.
        ''' </summary>
        InfoOBJ_end = InfoOBJ + &H1FFFFF

        NameOBJ = InfoOBJ_end + 1
        NameOBJ_end = NameOBJ + &H1FFFFF

        BitsOBJ = NameOBJ_end + 1
        BitsOBJ_end = BitsOBJ + &H1FFFFF

        CrossOBJ = BitsOBJ_end + 1
        CrossOBJ_end = CrossOBJ + &H1FFFFF

        ArrayOBJ = CrossOBJ_end + 1
        ArrayOBJ_end = ArrayOBJ + &H1FFFFF

        HelpOBJ = &H10E00000 ' 283 115 520
        HelpOBJ_end = HelpOBJ + &H1FFFFF

        UserOBJ = HelpOBJ_end + 1
        UserOBJ_end = UserOBJ + &H1FFFFF
    End Enum
#End Region

#Region "============================== ID HELPERS =============================================="
    ''' <summary>
    ''' Passing 255, or omitting the CRIS, yields 0. For example, Request (&amp;H10000) to node
    ''' &amp;HFE gives &amp;H10000 + &amp;H1FC0 = &amp;H11FC0.
    ''' </summary>
    Public Function fCAN_id(ByVal _mess As Integer, ByVal _nnd As Byte, Optional ByVal _cris As Byte = 255) As Integer
        If _cris = 255 Then
            _cris = 0
        End If
        Return _mess + _nnd * 32 + _cris * 2
    End Function

    ''' <summary>
    ''' Uses the same layout as fCAN_id, but the node and CRIS come from the shared g_XAF record.
    ''' </summary>
    Public Function g_id(ByVal _mess As Integer) As Integer
        Return _mess + (CInt(modCC01.g_XAF.NND) << 5) + (CInt(modCC01.g_XAF.CRIS) << 1)
    End Function

    ''' <summary>
    ''' Uses _ME as the node and adds 30, which is CRIS 15 times two, so g_cris on the result
    ''' returns 15.
    ''' </summary>
    Public Function g_id_ME(ByVal _mess As Integer) As Integer
        Return _mess + (CInt(_ME) << 5) + 30
    End Function

    Public Function g_id_ISP(ByVal _mess As Integer) As Integer
        Return _mess + modCC01.g_XAF.CRIS * 16
    End Function

    ''' <summary>
    ''' Clears the node and CRIS fields, the low 13 bits, leaving only the message code.
    ''' </summary>
    Public Function g_mess(ByVal _mess As Integer) As Integer
        Return CInt(_mess And &HFFFFE000L)
    End Function

    Public Function g_mess_obj(ByVal _mess As Integer) As Integer
        Return CInt(_mess And &HFFE00000L)
    End Function

    ''' <summary>
    ''' Reads bits 5 to 12. g_nnd_obj reads bits 13 to 20, where g_id_obj places the destination
    ''' node.
    ''' </summary>
    Public Function g_nnd(ByVal _id As Integer) As Byte
        Return CByte(_id >> 5 And 255)
    End Function

    Public Function g_nnd_obj(ByVal _id As Integer) As Byte
        Return CByte(_id >> 13 And 255)
    End Function

    ''' <summary>
    ''' The low five bits are halved with floating division and rounded by CByte, so 30 gives 15 and
    ''' 3 gives 2.
    ''' </summary>
    Public Function g_cris(ByVal _id As Integer) As Byte
        Return CByte((_id And 31) / 2)
    End Function

    ''' <summary>
    ''' The destination node is multiplied by 8192 (shift 13) and the source node by 32 (shift 5).
    ''' The _cris argument does not enter the result.
    ''' </summary>
    Public Function g_id_obj(ByVal _mess As Integer, ByVal _nnd_dist As Byte, ByVal _nnd_source As Byte, ByVal _cris As Byte) As Integer
        Return _mess + _nnd_dist * 8192 + _nnd_source * 32
    End Function

    ''' <summary>
    ''' The message word and the destination node are both shifted by 13, so they add within the
    ''' same field. The source is _ME with the CRIS-15 value 30.
    ''' </summary>
    Public Function g_mesw_dist_me(ByVal _mesw As Integer, ByVal _nnd_dist As Byte) As Integer
        Dim id As Integer = _mesw << 13
        id += CInt(_nnd_dist) << 13
        id += CInt(_ME) << 5
        id += 30
        Return id
    End Function

    ''' <summary>
    ''' Needs at least four bytes. Each byte becomes two uppercase hex digits, so {1, &amp;HAB, 0,
    ''' &amp;H10} gives "01AB0010".
    ''' </summary>
    Public Function g_serial(ByVal _arr() As Byte) As String
        Dim serial As String = ""
        For i As Integer = 0 To 3
            serial &= Right("0" & Hex(_arr(i)), 2)
        Next
        Return serial
    End Function

    ''' <summary>
    ''' Like fCAN_id, except that 255 triggers a CRIS lookup from the node ranges instead of
    ''' becoming 0.
    ''' </summary>
    Public Function set_ID(ByVal _mess As Integer, ByVal _nnd As Byte, Optional ByVal _cris As Byte = 255) As Integer
        If _cris = _WARNING Then
            _cris = find_CRIS(_nnd)
        End If
        Return _mess + _nnd * 32 + _cris * 2
    End Function

    ''' <summary>
    ''' Returns the index of the first structCRIS_NND entry whose min..max range contains the node.
    ''' Returning 0 on no match makes that case indistinguishable from a match on entry 0.
    ''' </summary>
    Friend Function find_CRIS(ByVal _nnd As Byte) As Byte
        For i As Integer = 0 To UBound(modCC01.structCRIS_NND)
            If _nnd >= modCC01.structCRIS_NND(i).min_NND And _nnd <= modCC01.structCRIS_NND(i).max_NND Then
                Return CByte(i)
            End If
        Next
        Return _OK
    End Function
#End Region

#Region "============================== UTILITIES =============================================="
    Public Function charBootInfo(ByVal _byte As Byte) As Char
        Dim ch As Char
        ' A byte of 255 is shown as "?"; any other byte is converted with Chr.
        If _byte = _WARNING Then
            ch = "?"c
        Else
            ch = Chr(_byte)
        End If
        Return ch
    End Function

    ''' <summary>
    ''' Table lookup, so 42 returns &amp;H42. Any input above 99 falls outside the array and throws.
    ''' </summary>
    Public Function BYTE_2_BCD(ByVal _byte As Byte) As Byte
        Dim bcd() As Byte = {&H0, &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, _
                             &H10, &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18, &H19, _
                             &H20, &H21, &H22, &H23, &H24, &H25, &H26, &H27, &H28, &H29, _
                             &H30, &H31, &H32, &H33, &H34, &H35, &H36, &H37, &H38, &H39, _
                             &H40, &H41, &H42, &H43, &H44, &H45, &H46, &H47, &H48, &H49, _
                             &H50, &H51, &H52, &H53, &H54, &H55, &H56, &H57, &H58, &H59, _
                             &H60, &H61, &H62, &H63, &H64, &H65, &H66, &H67, &H68, &H69, _
                             &H70, &H71, &H72, &H73, &H74, &H75, &H76, &H77, &H78, &H79, _
                             &H80, &H81, &H82, &H83, &H84, &H85, &H86, &H87, &H88, &H89, _
                             &H90, &H91, &H92, &H93, &H94, &H95, &H96, &H97, &H98, &H99}
        Return bcd(_byte)
    End Function

    ''' <summary>
    ''' Busy-waits on DateAndTime.Timer, which counts seconds since midnight, and blocks the calling
    ''' thread throughout. When the count wraps at midnight, adding 86400 keeps elapsed positive.
    ''' For example, 1000 ms loops until elapsed reaches 1.0.
    ''' </summary>
    Public Sub Delay_ms(ByVal _ms As Long)
        Dim start As Double = DateAndTime.Timer
        Dim elapsed As Double
        Do
            elapsed = DateAndTime.Timer - start
            If elapsed < 0 Then elapsed += 86400
        Loop While elapsed < _ms / 1000
    End Sub

    ''' <summary>
    ''' Overwrites all eight bytes of can_arr, and any omitted argument becomes 0, so earlier
    ''' payload bytes never linger.
    ''' </summary>
    Public Sub MacroArrData(Optional ByVal arg0 As Byte = 0, Optional ByVal arg1 As Byte = 0, Optional ByVal arg2 As Byte = 0, Optional ByVal arg3 As Byte = 0, _
                            Optional ByVal arg4 As Byte = 0, Optional ByVal arg5 As Byte = 0, Optional ByVal arg6 As Byte = 0, Optional ByVal arg7 As Byte = 0)
        can_arr(0) = arg0
        can_arr(1) = arg1
        can_arr(2) = arg2
        can_arr(3) = arg3
        can_arr(4) = arg4
        can_arr(5) = arg5
        can_arr(6) = arg6
        can_arr(7) = arg7
    End Sub

    ''' <summary>
    ''' The handler is expected to read prnText, prnColor and prnBold, so these fields are set
    ''' before the event is raised. Exceptions from raising the event are discarded, so a failure
    ''' drops the message silently.
    ''' </summary>
    Public Sub PrintMessage(ByRef sText As String, Optional ByVal sColor As String = "Black", Optional ByRef bBold As Boolean = False)
        prnText = sText
        prnColor = sColor
        prnBold = bBold
        Try
            modStartUp.evCAN.CauseEvent_PrintMessage()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prints the data bytes up to DLC as two-digit hex and pads to eight slots with " __". For DLC
    ''' 2 with bytes 01 and A0, this gives " 01 A0 __ __ __ __ __ __".
    ''' </summary>
    Friend Function PrepareCANmessage(ByRef _UsbCanTable As clsUSB_SysTec.tCanMsgStruct, ByVal _add As String) As String
        Dim result As String
        Dim data As String = ""
        Dim m As Byte = 0
        Do While m < _UsbCanTable.m_bDLC
            data = data & " " & Right("0" & Hex(_UsbCanTable.m_bData(m)), 2)
            m = CByte(m + 1)
        Loop
        Do While m < 8
            data &= " __"
            m = CByte(m + 1)
        Loop
        ' Bit 7 of m_bFF marks an extended frame. Its ID is shifted left three bits and printed as
        ' eight digits, so &H11FC0 prints as 0008FE00. A standard ID prints as three digits
        ' followed by underscores.
        If (_UsbCanTable.m_bFF And 128) <> 0 Then
            Dim n As UInteger = CUInt(_UsbCanTable.m_dwID) << 3
            result = Right("0000000" & Hex(n), 8) & "  " & data & "  " & _add & CStr(dTime - lastTime) & "ms"
        Else
            result = Right("00" & Hex(_UsbCanTable.m_dwID), 3) & "_____  " & data & "  " & _add & CStr(dTime - lastTime) & "ms"
        End If
        ' Storing dTime here makes the next call report the gap since this frame.
        lastTime = dTime
        Return result
    End Function
#End Region

End Module
