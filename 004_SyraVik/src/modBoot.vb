' Prepares firmware images and boot-info blocks for nodes addressed by a CAN channel and node
' number, then hands each one to a new clsBoot session whose StartBooting text becomes the result.
' Intel HEX files are read by H2R into a zero-filled buffer, shifted down by a skip address and
' trimmed to the highest byte written. The C51 and ARM HexToArray routines then read the image
' header for name, version and MCU ids, and can stamp a length and CRC into it. The Update
' functions chain these steps into BOOT_C51_ARR or BOOT_ARM_ARR. Status travels as text: every
' path returns a BOOT_MESSAGE_* string or the session's own text. Failures are also raised through
' evBoot_Message.
Option Explicit On

Imports System
Imports System.IO
Imports Microsoft.VisualBasic


Public Module modBoot
    ''' <summary>
    ''' Holds the most recent session. Every BOOT_* entry point below assigns a new clsBoot here
    ''' before calling StartBooting, so only the latest session stays referenced from this module.
    ''' </summary>
    Dim ClassBoot As clsBoot

    Public Const CURRENT_VERSION As String = "0.1.24"

    Public READY_OBJECT_EXIST As Boolean = False
    Public ENABLE_RELOCATION As Boolean = True
    Public ENABLE_FEATURES As Boolean = True
    Public ENABLE_AUTOLOAD_APP As Boolean = False

    ''' <summary>
    ''' These strings double as status codes. Loaders return them, and callers test equality against
    ''' BOOT_MESSAGE_HEX_OPEN_OK, so two messages with the same text could not be told apart.
    ''' </summary>
    Public BOOT_MESSAGE_METHOD_ERR As String = "Not support method"
    Public BOOT_MESSAGE_NND_NEW As String = "New NND #"
    Public BOOT_MESSAGE_NND_BUSY As String = "NND now busy"
    Public BOOT_MESSAGE_NND_RESTART As String = "NND restarting ... "
    Public BOOT_MESSAGE_NND_BOOTING As String = "Booting start ... "
    Public BOOT_MESSAGE_NND_FINISH As String = "Booting finish ... "
    Public BOOT_MESSAGE_RESULT_OK As String = "Booting OK ... "
    Public BOOT_MESSAGE_RESULT_BAD As String = "Booting Error: "

    Public BOOT_MESSAGE_HEX_OPEN_OK As String = "HEX file open OK"
    Public BOOT_MESSAGE_HEX_WARNING As String = "HEX file warning"
    Public BOOT_MESSAGE_HEX_NOT_EXISTS As String = "HEX application file not exist"
    Public BOOT_MESSAGE_HEX_IS_EMPTY As String = "HEX application file is empty"
    Public BOOT_MESSAGE_HEX_NEED_DEFINE As String = "HEX application file need define"
    Public BOOT_MESSAGE_HEX_BOOT_ERROR As String = "HEX boot file open error"
    Public BOOT_MESSAGE_HEX_BOOT_LEN As String = "HEX boot file incorrect"
    Public BOOT_MESSAGE_HEX_FILE_BIG As String = "HEX address oreflow (need resize APP)'"
    Public BOOT_MESSAGE_HEX_UPDATE_ERROR As String = "HEX update file open error"
    Public BOOT_MESSAGE_HEX_UPDATE_OVERFLOW As String = "HEX update file overflow data"

    Public BOOT_MESSAGE_NO_SELECT_CRIS As String = "Not select CRIS"
    Public BOOT_MESSAGE_NO_SELECT_NND As String = "Not select NND"
    Public BOOT_MESSAGE_CHANGE_CRIS As String = "CRIS not support"
    Public BOOT_MESSAGE_CONFLICT_NND As String = "Conflict select NND"
    Public BOOT_MESSAGE_NO_SET_SERIAL As String = "Update NND serial"
    Public BOOT_MESSAGE_CHANGE_NND_OK As String = "New NND = "


    ''' <summary>
    ''' Describes one image. pathHex, offset, remap and crc steer loading. nameBin, NameMe, Version
    ''' and idMCU are filled in by the HexToArray routines from the image header.
    ''' </summary>
    Public Structure BOOT_DEV_STRUCT
        Dim pathHex As String
        Dim nameBin As String
        Dim NameMe As String
        Dim Version As String
        Dim idMCU As Byte()
        Dim size As Integer
        Dim offset As Integer
        Dim flash As Byte
        Dim remap As Boolean
        Dim crc As Boolean
    End Structure
    ''' <summary>
    ''' Selects the target through CAN and NND and carries the three image descriptions. The Update
    ''' functions take it ByVal, so what they write into it stays in their copy, except where
    ''' BOOT_C51_ArrayUpdateBOOT receives it ByRef.
    ''' </summary>
    Public Structure BOOT_INFO_STRUCT
        Dim CAN As Byte
        Dim NND As Byte
        Dim NND_SRV As Byte
        Dim BOOT As BOOT_DEV_STRUCT
        Dim APP As BOOT_DEV_STRUCT
        Dim DATA As BOOT_DEV_STRUCT

        Dim MCU As String
        Dim remote As Boolean
        Dim file As Boolean
        Dim DEV_STRUCT As String
    End Structure
    ''' <summary>
    ''' Values run from 0 through _ReceiveBlock = 12, then restart at _FinishWait = 19 and continue
    ''' to _Disposed = 24.
    ''' </summary>
    Public Enum enumBootFaza
        _Nothing = 0
        _Connect
        _Disconnect
        _Restart
        _SendPrepare
        _SendRequest
        _SendWaitAnswer
        _SendPage
        _SendWaitResult
        _SendResultOK
        _RequestPrepare
        _ReceiveRequest
        _ReceiveBlock

        _FinishWait = 19
        _Finish
        _Abort
        _TimeOut
        _Finalize
        _Disposed
    End Enum
    ''' <summary>
    ''' Codes are grouped by tens: device answers from 1, command and phase faults from 10, timeouts
    ''' from 20, and method faults from 30.
    ''' </summary>
    Public Enum enumBootError
        _Nothing = 0
        _BootAnswerBusy
        _BootAnswerIgnore
        _BootAnswerError
        _BootAnswerIgnoreError
        _ReturnCodeCommand = 10
        _BadFaza
        _PageSize
        _TimeOutRestart = 20
        _TimeOutConnect
        _TimeOutAnswer
        _TimeOutFinish
        _TimeOutError
        _ErrorMethod = 30
        _UnsuppurtCommand
    End Enum
    Public Enum enumBootWarning
        _Nothing = 0
    End Enum
    Public Enum enumBootMethod
        _Nothing = 0
        _DirectFlash = 1
        _SecureFlash = 2
        _viaEEPROM = 3
    End Enum
    Public Enum enumBootCommand
        _read = 0
        _write = 2
        _write_verify = 3
        _abort = 4
        _finish = 7
        ' The same codes under the names clsBoot uses, as the MASK_BOOT_COMM_* values below.
        _Nothing = MASK_BOOT_COMM_DISCONNECT
        _Group = MASK_BOOT_COMM_BASE
        _Upload = MASK_BOOT_COMM_WRITE
        _Download = MASK_BOOT_COMM_WRITE_VERIFY
        _Stop = MASK_BOOT_COMM_ABORT
        _DirectFlash = MASK_BOOT_COMM_FINISH
        _Execute = MASK_BOOT_COMM_CONNECT
    End Enum

    Public Enum enumBootTarget
        _Buff = 0
        _RAM = 1
        _Flash = 2
        _EEPROM = 3
        _I2C = 4
        _SPI = 5
        _File = 6
        _IP_sock = 7
        _Secure = 8
        ' Memory targets lie below _Other; the boot info targets above it get no size announcement.
        _Other = 9

        _BootHW = 11
        _BootMID = 12
        _BootDate = 13
        _BootLIC = 14
        _BootInit = 15
    End Enum

    ''' <summary>
    ''' 512 bytes, which equals 0x200. The same value is also used as the page size for ARM targets
    ''' below.
    ''' </summary>
    Public Const C51_PAGE_DFEFAULT As Integer = 512
    ''' <summary>
    ''' 4194303 is &amp;H3FFFFF.
    ''' </summary>
    Public Const BOOT_ARR_SIZE As Integer = 4194303
    ''' <summary>
    ''' C51 memory map: reset vector at 0, boot code from 0x200, boot data at 0x1600, the
    ''' application info block at 0x1800, and application code from 0x1A00 up to 0x6FFF.
    ''' </summary>
    Public Const C51_ADR_RESET As Integer = &H0
    Public Const C51_ADR_BOOT_START As Integer = &H200
    Public Const C51_ADR_BOOT_DATA As Integer = &H1600
    Public Const C51_ADR_APP_DATA As Integer = &H1800
    Public Const C51_ADR_APP_START As Integer = &H1A00
    Public Const C51_ADR_APP_END As Integer = &H6FFF

    ''' <summary>
    ''' Each absolute address is C51_ADR_APP_DATA plus the matching C51_OFFSET_* value, for example
    ''' 0x1800 + 0x28 = 0x1828.
    ''' </summary>
    Public Const C51_ADR_APP_INFO_NND As Integer = &H1800
    Public Const C51_ADR_APP_INFO_CRIS As Integer = &H1801
    Public Const C51_ADR_APP_AREA_CUSTOM As Integer = &H1828

    ''' <summary>
    ''' C51 header layout within the image: node at 0, CRIS at 1, CRC start address at 0x22 to 0x23
    ''' (big-endian), covered length at 0x24 to 0x25, CRC8 at 0x26, init flag at 0x27, custom area
    ''' from 0x28, and length-prefixed fields from 0x30.
    ''' </summary>
    Private Const C51_OFFSET_APP_INFO_NND As Integer = &H0
    Private Const C51_OFFSET_APP_INFO_CRIS As Integer = &H1
    Private Const C51_OFFSET_APP_CRC_ADR As Integer = &H22
    Private Const C51_OFFSET_APP_CRC_LEN As Integer = &H24
    Private Const C51_OFFSET_APP_CRC_VALUE As Integer = &H26
    Private Const C51_OFFSET_APP_CRC_INIT_OK As Integer = &H27
    Private Const C51_OFFSET_APP_AREA_CUSTOM As Integer = &H28
    Private Const C51_OFFSET_APP_AREA_VALID As Integer = &H30
    Private Const C51_CRC_INIT_OK As Byte = &HA5

    ''' <summary>
    ''' ARM header layout: CRC32 little-endian at 0 to 3, the marker word at 4, covered length
    ''' little-endian at 0x0C to 0x0F, node at 0x10, and length-prefixed fields from 0x40.
    ''' </summary>
    Private Const ARM_OFFSET_APP_CRC_VALUE As Integer = &H0
    Private Const ARM_OFFSET_APP_INENT_WORLD As Integer = &H4
    Private Const ARM_OFFSET_APP_CRC_LEN As Integer = &HC
    Private Const ARM_OFFSET_APP_INFO_NND As Integer = &H10
    Private Const ARM_OFFSET_APP_AREA_MARK As Integer = &H30
    Private Const ARM_OFFSET_APP_AREA_CUSTOM As Integer = &H38
    Private Const ARM_OFFSET_APP_AREA_VALID As Integer = &H40
    Private Const ARM_APP_WORD As Integer = &H20505041

    ''' <summary>
    ''' Command byte flags: bit 7 connect, bit 6 busy, bit 5 error, bit 4 ignore, bit 3 info.
    ''' </summary>
    Public Const MASK_BOOT_COMM_DISCONNECT As Byte = &H0
    Public Const MASK_BOOT_COMM_CONNECT As Byte = &H80
    Public Const MASK_BOOT_COMM_BUSY As Byte = &H40
    Public Const MASK_BOOT_COMM_ERROR As Byte = &H20
    Public Const MASK_BOOT_COMM_IGNORE As Byte = &H10
    Public Const MASK_BOOT_COMM_INFO As Byte = &H8

    ''' <summary>
    ''' The low three bits carry the command code. 0x7 means finish, and 0x3 means write plus
    ''' verify.
    ''' </summary>
    Public Const MASK_BOOT_COMM_ABORT As Byte = &H4
    Public Const MASK_BOOT_COMM_WRITE As Byte = &H2
    Public Const MASK_BOOT_COMM_VERIFY As Byte = &H1
    Public Const MASK_BOOT_COMM_FINISH As Byte = &H7

    Public Const MASK_BOOT_COMM_READ As Byte = &H0
    Public Const MASK_BOOT_COMM_WRITE_VERIFY As Byte = &H3 '= MASK_BOOT_COMM_WRITE + MASK_BOOT_COMM_VERIFY

    Public Const MASK_BOOT_COMM_WARNING As Byte = &H70 ' = MASK_BOOT_COMM_BUSY + MASK_BOOT_COMM_ERROR + MASK_BOOT_COMM_IGNORE
    Public Const MASK_BOOT_COMM_BASE As Byte = &H7  ' = MASK_BOOT_COMM_ABORT + MASK_BOOT_COMM_WRITE + MASK_BOOT_COMM_VERIFY
    Public Const MASK_BOOT_COMM_RST As Byte = &H87 ' = MASK_BOOT_COMM_CONNECT + MASK_BOOT_COMM_BASE

    '=================== MCU Flash =============================
    Private Const MASK_BOOT_NND_DEVELOPER As Byte = &H80

    ''' <summary>
    ''' 28 bytes of boot info stored in flash plus a 4-byte header gives the 32-byte block that
    ''' BOOT_NND_Init builds.
    ''' </summary>
    Public Const LEN_FLASH_BootInfo As Integer = &H20 - 4
    Public Const LEN_HEADER_BootInfo As Integer = &H4
    Public Const LEN_SEND_BootInfo As Integer = LEN_FLASH_BootInfo + LEN_HEADER_BootInfo

    ''' <summary>
    ''' Module-level events. Code outside a module cannot use RaiseEvent on its events, which is why
    ''' the public Raise_* wrappers below exist.
    ''' </summary>
    Public Event evBoot_Start(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
    Public Event evBoot_Progress(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
    Public Event evBoot_Finish(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
    Public Event evBoot_Message(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)

    Sub Raise_evBoot_Start(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
        RaiseEvent evBoot_Start(_can, _nnd, _max)
    End Sub
    Sub Raise_evBoot_Progress(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
        RaiseEvent evBoot_Progress(_can, _nnd, _value)
    End Sub
    Sub Raise_evBoot_Finish(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        RaiseEvent evBoot_Finish(_can, _nnd, _mess)
    End Sub
    Sub Raise_evBoot_Message(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
        RaiseEvent evBoot_Message(_can, _nnd, _mess)
    End Sub
    ''' <summary>
    ''' Returns False for an empty serial and for the "--------" placeholder that BOOT_NND_Init
    ''' writes. Otherwise it parses characters 3 and 4 as hex; a non-hex pair makes CLng throw.
    ''' </summary>
    Friend Function BOOT_isDeveloper(_can As Byte, _nnd As Byte) As Boolean
        If arrCAN(_can).arrNND(_nnd).SerialStr = "" Then Return False
        If (arrCAN(_can).arrNND(_nnd).SerialStr = "--------") Then Return False
        ' Example: a serial starting "01A3" gives 0xA3; 0xA3 And 0x80 is nonzero, so the result is
        ' True.
        If (CLng("&H" + Mid(arrCAN(_can).arrNND(_nnd).SerialStr, 3, 2)) And MASK_BOOT_NND_DEVELOPER) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Builds the 32-byte boot-info block for a node being given a new number and CRIS. It clears
    ''' the cached record for the new number, then sends the block through the current address _nnd
    ''' as a write (0x80 Or 0x02 = 0x82) to target _BootInit.
    ''' </summary>
    Friend Function BOOT_NND_Init(_can As Byte, _nnd As Byte, _nnd_new As Byte, _cris_new As Byte) As String
        Dim b_inf(LEN_SEND_BootInfo - 1) As Byte
        ' Timer is seconds since midnight and is rounded into a Long here.
        Dim t As Long = Timer

        b_inf(0) = _nnd_new
        b_inf(1) = _cris_new
        b_inf(2) = _WARNING
        b_inf(3) = _WARNING

        ' Reads the cached PCB fields of the new node number before they are reset further down.
        ' PCB_Rev needs two characters and the others one, because Asc on an empty string throws.
        b_inf(4) = Asc(Mid(arrCAN(_can).arrNND(_nnd_new).PCB_Type, 1, 1))
        b_inf(5) = Asc(Mid(arrCAN(_can).arrNND(_nnd_new).PCB_Code, 1, 1))
        b_inf(6) = Asc(Mid(arrCAN(_can).arrNND(_nnd_new).PCB_Rev, 1, 1))
        b_inf(7) = Asc(Mid(arrCAN(_can).arrNND(_nnd_new).PCB_Rev, 2, 1))

        ' Packs the last digit of the year into the high nibble and the month into the low nibble.
        ' Example: digit 4 and month 11 give 4*16 + 11 = 0x4B.
        b_inf(8) = CByte(Val(Right(CStr(Year(Now)), 1)) * 16) + CByte(Month(Now))
        b_inf(9) = CByte(Day(Now))
        If isDeveloper Then
            b_inf(9) = b_inf(9) Or &H80
        End If
        ' Halving keeps the stamp within 16 bits: up to 86400 seconds becomes at most 43200, which
        ' fits in two bytes.
        b_inf(10) = HByte(t >> 1)
        b_inf(11) = LByte(t >> 1)

        ' ARM_OFFSET_APP_CRC_LEN is &HC, so this write fills byte 12.
        b_inf(ARM_OFFSET_APP_CRC_LEN) = arrCAN(_can).arrNND(_nnd_new).idManuf
        b_inf(13) = arrCAN(_can).arrNND(_nnd_new).idMCU

        b_inf(14) = _OK
        b_inf(15) = _OK
        ' ARM_OFFSET_APP_INFO_NND is &H10, so this fills byte 16.
        b_inf(ARM_OFFSET_APP_INFO_NND) = _WARNING
        b_inf(17) = _WARNING
        b_inf(18) = _WARNING
        b_inf(19) = _WARNING
        b_inf(20) = _WARNING
        b_inf(21) = _WARNING
        b_inf(22) = _WARNING
        b_inf(23) = _WARNING
        b_inf(24) = _WARNING
        b_inf(25) = _WARNING
        b_inf(26) = _WARNING
        b_inf(27) = _WARNING
        ' LEN_FLASH_BootInfo is 28, so this fills byte 28. Bytes 0 to 31 are all set.
        b_inf(LEN_FLASH_BootInfo) = _WARNING
        b_inf(29) = _WARNING
        b_inf(30) = _WARNING
        b_inf(31) = _WARNING
        ' Placeholders mark the cached data as unknown. BOOT_isDeveloper treats "--------" as not
        ' a developer.
        arrCAN(_can).arrNND(_nnd_new).PCB_Type = "-"
        arrCAN(_can).arrNND(_nnd_new).PCB_Code = "-"
        arrCAN(_can).arrNND(_nnd_new).PCB_Rev = "--"
        arrCAN(_can).arrNND(_nnd_new).SerialStr = "--------"
        arrCAN(_can).arrNND(_nnd_new).BootInfo = "--------"
        arrCAN(_can).arrNND(_nnd_new).AppInfo = "--------"
        arrCAN(_can).arrNND(_nnd_new).idManuf = _WARNING
        arrCAN(_can).arrNND(_nnd_new).idMCU = _WARNING

        ' Offset 0 and a 512-byte page. The block travels to the node's present address _nnd, not
        ' to _nnd_new.
        ClassBoot = New clsBoot(_can, _nnd, b_inf, 0, C51_PAGE_DFEFAULT, MASK_BOOT_COMM_CONNECT Or MASK_BOOT_COMM_WRITE, enumBootTarget._BootInit)

        Return ClassBoot.StartBooting()
    End Function
    ''' <summary>
    ''' Sends any prepared array to the chosen target as a plain write (0x82), starting at offset 0
    ''' with no skip or restart settings.
    ''' </summary>
    Friend Function BOOT_NND_WriteTarget(_can As Byte, _nnd As Byte, _arr() As Byte, _targ As modBoot.enumBootTarget) As String
        ClassBoot = New clsBoot(_can, _nnd, _arr, 0, C51_PAGE_DFEFAULT, MASK_BOOT_COMM_CONNECT Or MASK_BOOT_COMM_WRITE, _targ)

        Return ClassBoot.StartBooting()
    End Function
    ''' <summary>
    ''' Only _DirectFlash is handled. It writes with verify (0x80 Or 0x03 = 0x83) to flash. Any
    ''' other method returns BOOT_MESSAGE_METHOD_ERR without creating a session.
    ''' </summary>
    Friend Function BOOT_C51_ARR(_can As Byte, _nnd As Byte, ByRef _arr() As Byte, Optional offset As Integer = 0, Optional _method As enumBootMethod = enumBootMethod._DirectFlash) As String
        Select Case _method
            Case enumBootMethod._DirectFlash
                ClassBoot = New clsBoot(_can, _nnd, _arr, offset, C51_PAGE_DFEFAULT, MASK_BOOT_COMM_CONNECT Or MASK_BOOT_COMM_WRITE_VERIFY, enumBootTarget._Flash)
                ' The skip values equal the C51 boot start 0x200 and boot data address 0x1600.
                ClassBoot.SkipOffset = C51_PAGE_DFEFAULT
                ClassBoot.SkipLen = C51_ADR_BOOT_DATA

                ' A session gets Restart set unless the node's cached name begins with "BOOT".
                If Left(arrCAN(_can).arrNND(_nnd).Name, 4) <> "BOOT" Then
                    ClassBoot.Restart = True
                End If

                ClassBoot.Method = enumBootMethod._DirectFlash
                Return ClassBoot.StartBooting()
        End Select
        Return BOOT_MESSAGE_METHOD_ERR
    End Function
    ''' <summary>
    ''' Same as BOOT_C51_ARR, but both skip values are 0 and the 512-byte C51 page size is reused.
    ''' </summary>
    Friend Function BOOT_ARM_ARR(_can As Byte, _nnd As Byte, ByRef _arr() As Byte, Optional offset As Integer = 0, Optional _method As enumBootMethod = enumBootMethod._DirectFlash) As String
        Select Case _method
            Case enumBootMethod._DirectFlash
                ClassBoot = New clsBoot(_can, _nnd, _arr, offset, C51_PAGE_DFEFAULT, MASK_BOOT_COMM_CONNECT Or MASK_BOOT_COMM_WRITE_VERIFY, enumBootTarget._Flash)
                ClassBoot.SkipOffset = 0
                ClassBoot.SkipLen = 0
                If Left(arrCAN(_can).arrNND(_nnd).Name, 4) <> "BOOT" Then
                    ClassBoot.Restart = True
                End If

                ClassBoot.Method = enumBootMethod._DirectFlash
                Return ClassBoot.StartBooting()
        End Select
        Return BOOT_MESSAGE_METHOD_ERR
    End Function
    ''' <summary>
    ''' Loads the application HEX, stamps its header, and flashes it through BOOT_C51_ARR. An image
    ''' of 0x30 bytes or fewer, or a failed header check, yields BOOT_MESSAGE_HEX_WARNING and an
    ''' evBoot_Message.
    ''' </summary>
    Friend Function BOOT_C51_UpdateAPP(_boot As BOOT_INFO_STRUCT, Optional _method As enumBootMethod = enumBootMethod._DirectFlash) As String
        Dim arrAPP(65535) As Byte
        Dim _res As String
        Dim n As Integer

        ' _boot is a ByVal copy, so this fixed 0x1800 only affects this call and the offset passed
        ' on below.
        _boot.APP.offset = C51_ADR_APP_DATA '0x4800 for BOOT & 0x1800 for APP 

        ' HEX_2_ARR re-dimensions the array ByRef, so the 65536-byte size declared above does not
        ' limit the image.
        n = BOOT_C51_HexToArray(arrAPP, _boot.APP)
        If n = 0 Then
            _res = BOOT_MESSAGE_HEX_WARNING
            Raise_evBoot_Message(_boot.CAN, _boot.NND, _res)
            Return _res
        End If

        Return BOOT_C51_ARR(_boot.CAN, _boot.NND, arrAPP, _boot.APP.offset, _method)
    End Function
    ''' <summary>
    ''' ARM counterpart. The array is replaced while loading, just like the C51 one, and the session
    ''' always starts at offset 0 whatever APP.offset holds.
    ''' </summary>
    Friend Function BOOT_ARM_UpdateAPP(_boot As BOOT_INFO_STRUCT, Optional _method As enumBootMethod = enumBootMethod._DirectFlash) As String
        Dim arrAPP(_boot.APP.size - 1) As Byte
        Dim _res As String
        Dim n As Integer

        n = BOOT_ARM_HexToArray(arrAPP, _boot.APP)
        If n = 0 Then
            _res = BOOT_MESSAGE_HEX_WARNING
            Raise_evBoot_Message(_boot.CAN, _boot.NND, _res)
            Return _res
        End If

        Return BOOT_ARM_ARR(_boot.CAN, _boot.NND, arrAPP, 0, _method)
    End Function

    ''' <summary>
    ''' Builds a combined image (update stub followed by the boot code) and flashes it at
    ''' APP.offset. A zero length means the failure was already reported by
    ''' BOOT_C51_ArrayUpdateBOOT.
    ''' </summary>
    Friend Function BOOT_C51_UpdateBOOT(_boot As BOOT_INFO_STRUCT, Optional _method As enumBootMethod = enumBootMethod._DirectFlash) As String
        Dim _arr(65535) As Byte

        If BOOT_C51_ArrayUpdateBOOT(_arr, _boot) = 0 Then
            Return BOOT_MESSAGE_HEX_UPDATE_ERROR
        End If

        Return BOOT_C51_ARR(_boot.CAN, _boot.NND, _arr, _boot.APP.offset, _method)

    End Function
    ''' <summary>
    ''' Assembles the update image into _arr, which is re-dimensioned and replaced. It returns its
    ''' byte length, or 0 after raising evBoot_Message. The _boot parameter is ByRef, so the header
    ''' fields that BOOT_C51_HexToArray fills reach the caller.
    ''' </summary>
    Friend Function BOOT_C51_ArrayUpdateBOOT(ByRef _arr() As Byte, ByRef _boot As BOOT_INFO_STRUCT) As Integer
        Dim _Update(65535) As Byte
        Dim _arrBoot(65535) As Byte
        Dim _diff As Integer
        Dim _res As String


        ' Replace compares case-sensitively by default, so only a lower-case ".hex" path is turned
        ' into the "_UPDATE.hex" name.
        Dim fName As String = Replace(_boot.BOOT.pathHex, ".hex", "_UPDATE.hex")
        _res = HEX_2_ARR(_Update, fName, _boot.APP.offset)
        If _res <> BOOT_MESSAGE_HEX_OPEN_OK Then
            Raise_evBoot_Message(_boot.CAN, _boot.NND, _res)
            Return 0
        End If

        'AppInfo
        Dim i As Integer
        Dim offs As Integer

        i = C51_OFFSET_APP_AREA_CUSTOM
        ' Three big-endian words in the stub's custom area at 0x28: where the stub ends, and the
        ' start and end addresses of the boot code to append.
        Dim _update_end As Integer = (CInt(_Update(i + 0)) << 8) + CInt(_Update(i + 1))
        Dim _boot_begin As Integer = (CInt(_Update(i + 2)) << 8) + CInt(_Update(i + 3))
        Dim _boot_end As Integer = (CInt(_Update(i + 4)) << 8) + CInt(_Update(i + 5))

        ' The whole loaded stub must end at or before _update_end. Example: offset 0x1800 and
        ' 0x400 loaded bytes need _update_end of at least 0x1C00.
        If _update_end < (_boot.APP.offset + UBound(_Update) + 1) Then
            _res = BOOT_MESSAGE_HEX_UPDATE_OVERFLOW
            Raise_evBoot_Message(_boot.CAN, _boot.NND, _res)
            Return 0
        End If

        fName = _boot.BOOT.pathHex
        ' Loading the boot HEX with _boot_begin as the skip address puts that address at index 0.
        _res = HEX_2_ARR(_arrBoot, fName, _boot_begin)
        If _res <> BOOT_MESSAGE_HEX_OPEN_OK Then
            _res = BOOT_MESSAGE_HEX_BOOT_ERROR
            Raise_evBoot_Message(_boot.CAN, _boot.NND, _res)
            Return 0
        End If

        ' Example: offset 0x1800, _update_end 0x2000, boot range 0x0200 to 0x1600 give _diff 0x800
        ' and offs 0x1400, for a 0x1C00-byte result.
        _diff = _update_end - _boot.APP.offset
        offs = _boot_end - _boot_begin

        ReDim _arr(_diff + offs - 1)

        ' The stub fits within _diff bytes because of the overflow check. The boot copy needs at
        ' least offs bytes loaded, or Array.Copy throws.
        Array.Copy(_Update, _arr, UBound(_Update) + 1)
        Array.Copy(_arrBoot, 0, _arr, _diff, offs)

        ' Overwrites header bytes 0 and 1 with the node number and its CRIS value.
        _arr(0) = _boot.NND
        _arr(1) = find_CRIS(_boot.NND)

        ' Passing False skips reloading, so only the header fields and the CRC are computed on the
        ' assembled array.
        BOOT_C51_HexToArray(_arr, _boot.APP, False)

        Return _diff + offs

    End Function
    ''' <summary>
    ''' Reads the C51 header into _dev and, when _dev.crc is set, writes the covered length, the
    ''' CRC8 and the init flag into the image. It returns the array length if that exceeds 0x30, and
    ''' 0 on load failure, on a short array, or on a CRC start below 0x30.
    ''' </summary>
    Friend Function BOOT_C51_HexToArray(ByRef _arr() As Byte, ByRef _dev As BOOT_DEV_STRUCT, Optional _hex_2_arr As Boolean = True) As Integer
        Dim _res As String
        If _hex_2_arr Then
            _res = HEX_2_ARR(_arr, _dev.pathHex, _dev.offset, _dev.remap)
        Else
            _res = BOOT_MESSAGE_HEX_OPEN_OK
        End If

        If _res = BOOT_MESSAGE_HEX_OPEN_OK Then
            Dim i As Integer

            i = 0

            ' nameBin starts with the hex text of byte 0, the node number.
            _dev.nameBin = byteHEX(_arr(i))
            ' At 0x30 sits a length byte followed by the MCU id bytes. A length of 0 gives an
            ' empty idMCU. The next length-prefixed field is then skipped whole.
            i = 48
            ReDim _dev.idMCU(_arr(i) - 1)
            Array.Copy(_arr, i + 1, _dev.idMCU, 0, _arr(i))
            i += (_arr(i) + 1)
            i += (_arr(i) + 1)

            ' The block after the two fields supplies an optional byte (used only when byte +7 is
            ' nonzero), an 8-character name at +8, and 4 version characters at +16.
            If _arr(i + 7) <> 0 Then
                _dev.nameBin += byteHEX(_arr(i + 4))
            Else
                _dev.nameBin += "00"
            End If

            _dev.NameMe = ChrW(_arr(i + 8)) + ChrW(_arr(i + 9)) + ChrW(_arr(i + 10)) + ChrW(_arr(i + 11)) + ChrW(_arr(i + 12))
            _dev.NameMe += ChrW(_arr(i + 13)) + ChrW(_arr(i + 14)) + ChrW(_arr(i + 15))

            ' Packs the low nibbles of version characters 1 and 3 into one byte. The Byte shift
            ' drops the high bits. Example "1.25": 0x31 gives 0x10, 0x32 gives 0x02, the result is
            ' "12", and then 0x35 adds "35".
            _dev.nameBin += byteHEX(CByte(_arr(i + 16) << 4) And &HF0 Or _arr(i + 18) And &HF)
            _dev.nameBin += byteHEX(_arr(i + 19))

            _dev.Version = ChrW(_arr(i + 16)) + ChrW(_arr(i + 17)) + ChrW(_arr(i + 18)) + ChrW(_arr(i + 19))

            Dim dat_len As Integer
            Dim crc_adr As Integer
            Dim crc_len As Integer


            ' dat_len covers the whole loaded image. The header bytes below 0x30 lie outside the
            ' CRC range, so writing them later does not change the CRC.
            dat_len = UBound(_arr) + 1
            If dat_len > &H30 Then
                crc_adr = 0
                If _dev.crc Then
                    crc_adr = (CInt(_arr(C51_OFFSET_APP_CRC_ADR)) << 8) + CInt(_arr(&H23))
                    ' 0xFFFF means no start address was set. The default 0x30 is stored back as an
                    ' absolute address, for example 0x1830 for offset 0x1800.
                    If crc_adr = &HFFFF Then
                        crc_adr = &H30
                        _arr(C51_OFFSET_APP_CRC_ADR) = HByte(crc_adr + _dev.offset)
                        _arr(&H23) = LByte(crc_adr + _dev.offset)
                    Else
                        ' A stored address is absolute and is turned into an index here. It must
                        ' not point into the header below 0x30.
                        crc_adr -= _dev.offset
                        If crc_adr < &H30 Then Return 0
                    End If

                    ' Example: a 0x2000-byte array with a CRC start of 0x30 stores a length of
                    ' 0x1FD0 and takes the CRC8 over indices 0x30 to 0x1FFF.
                    dat_len -= crc_adr
                    _arr(C51_OFFSET_APP_CRC_LEN) = HByte(dat_len)
                    _arr(&H25) = LByte(dat_len)

                    'CRC value
                    _arr(C51_OFFSET_APP_CRC_VALUE) = CalculateCRC8(_arr, 0, crc_adr)
                    'CRC init flag
                    _arr(C51_OFFSET_APP_CRC_INIT_OK) = C51_CRC_INIT_OK
                End If

                ' Equals the full array length whether or not a CRC was written.
                Return dat_len + crc_adr
            End If

        End If
        Return 0
    End Function
    ''' <summary>
    ''' Reads the ARM header. The image must carry ARM_APP_WORD at offset 4, otherwise the result is
    ''' 0. With _dev.crc set it stamps the length and CRC32. It returns the array length when that
    ''' exceeds 10 bytes.
    ''' </summary>
    Friend Function BOOT_ARM_HexToArray(ByRef _arr() As Byte, ByRef _dev As BOOT_DEV_STRUCT, Optional _hex_2_arr As Boolean = True) As Integer
        Dim _res As String
        If _hex_2_arr Then
            _res = HEX_2_ARR(_arr, _dev.pathHex, _dev.offset, _dev.remap)
        Else
            _res = BOOT_MESSAGE_HEX_OPEN_OK
        End If

        If _res = BOOT_MESSAGE_HEX_OPEN_OK Then
            Dim i As Integer
            Dim offs As Integer

            i = ARM_OFFSET_APP_INENT_WORLD
            ' Read as a little-endian Int32 by BitConverter on the usual little-endian host.
            i = BitConverter.ToInt32(_arr, i)
            If i <> ARM_APP_WORD Then
                Return 0
            End If

            i = ARM_OFFSET_APP_INFO_NND
            _dev.nameBin = byteHEX(_arr(i)) + "00"

            '''''''''''idMCU
            i = ARM_OFFSET_APP_AREA_VALID
            ' Three length-prefixed fields from 0x40: the MCU ids, then two fields that are
            ' skipped. They are followed by two 32-bit absolute addresses.
            ReDim _dev.idMCU(_arr(i) - 1)
            Array.Copy(_arr, i + 1, _dev.idMCU, 0, _arr(i))
            i += _arr(i) + 1  ' length idMCU
            i += _arr(i) + 1  ' length validFlag
            i += _arr(i) + 1  ' length validAdr
            ' The first address points at the 4 version characters. Subtracting _dev.offset turns
            ' it into an index.
            offs = BitConverter.ToInt32(_arr, i)
            offs -= _dev.offset

            ' An address outside the loaded array falls back to "0000" in nameBin and a version of
            ' "----".
            If offs >= 0 AndAlso offs + 3 <= UBound(_arr) Then
                _dev.nameBin += byteHEX(CByte(_arr(offs + 0) << 4) And &HF0 Or _arr(offs + 2) And &HF)
                _dev.nameBin += byteHEX(_arr(offs + 3))
                _dev.Version = ChrW(_arr(offs + 0)) + ChrW(_arr(offs + 1)) + ChrW(_arr(offs + 2)) + ChrW(_arr(offs + 3))
            Else
                _dev.nameBin += "0000"
                _dev.Version = "----"
            End If

            '''''''''''NameMe
            i += 4
            ' The second address, 4 bytes further on, points at the 8-character name. Out of range
            ' gives "????????".
            offs = BitConverter.ToInt32(_arr, i)
            offs -= _dev.offset

            If offs >= 0 AndAlso offs + 7 <= UBound(_arr) Then
                _dev.NameMe = ChrW(_arr(offs + 0)) + ChrW(_arr(offs + 1)) + ChrW(_arr(offs + 2)) + ChrW(_arr(offs + 3)) + ChrW(_arr(offs + 4)) + ChrW(_arr(offs + 5)) + ChrW(_arr(offs + 6)) + ChrW(_arr(offs + 7))
            Else
                _dev.NameMe = "????????"
            End If

            Dim crc_val As UInteger
            Dim len As UInteger
            Dim offset As Integer

            offset = 0
            len = UBound(_arr) + 1

            ' With CRC on, bytes 0 to 3 hold the checksum and everything from byte 4 on is
            ' covered.
            If len > &HA Then
                If _dev.crc Then
                    offset = &H4
                    len = len - offset

                    ' The length must be written before the CRC is computed, because bytes 0x0C to
                    ' 0x0F lie inside the covered range.
                    _arr(ARM_OFFSET_APP_CRC_LEN) = len And &HFF
                    _arr(&HD) = (len >> 8) And &HFF
                    _arr(&HE) = (len >> 16) And &HFF
                    _arr(&HF) = (len >> 24) And &HFF
                    ' Argument order is (array, initial value, start index). The initial value is
                    ' 0 here.
                    crc_val = CalculateCRC32(_arr, 0, offset)
                    _arr(0) = crc_val And &HFF
                    _arr(1) = (crc_val >> 8) And &HFF
                    _arr(2) = (crc_val >> 16) And &HFF
                    _arr(3) = (crc_val >> 24) And &HFF
                End If
                ' len plus the 4 removed bytes gives back the full array length.
                Return len + offset
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Older loader built on FileOpen and LineInput with the same record handling as H2R. Errors
    ''' raised while parsing are not caught here. The Finally block only closes the file, so they
    ''' reach the caller.
    ''' </summary>
    Friend Function HEX_2_ARR_sss(ByRef arr() As Byte, fileHEX As String, Optional skipOffset As Integer = 0, Optional REMAP As Boolean = True) As String
        If fileHEX = "" Then
            Return BOOT_MESSAGE_HEX_NEED_DEFINE
        End If

        If Not My.Computer.FileSystem.FileExists(fileHEX) Then
            Return BOOT_MESSAGE_HEX_NOT_EXISTS
        End If

        If My.Computer.FileSystem.GetFileInfo(fileHEX).Length < 10 Then
            Return BOOT_MESSAGE_HEX_IS_EMPTY
        End If

        Dim skipAdr As Integer = skipOffset
        Dim skipPage As Integer = 0
        Dim adr As Long = 0
        Dim adrMAX As Long = 0
        Dim N As Byte
        Dim line As String
        Dim len As Integer = 0

        Dim numFile As Integer = FreeFile()

        Try
            FileOpen(numFile, fileHEX, OpenMode.Input)
        Catch ex As Exception
            Return BOOT_MESSAGE_HEX_WARNING
        End Try

        If REMAP Then
            ' REMAP keeps only the low 24 bits of the skip address, matching the masking of
            ' extended pages below.
            skipAdr = skipOffset And &HFFFFFF
        End If

        Try
        While Not EOF(numFile)
            line = LineInput(numFile)
            len = CByte("&H" + Mid(line, 2, 2))
            N = 8
            Select Case CByte("&H" + Mid(line, N, 2))
                Case 0
                    If REMAP = False AndAlso skipPage > &HFFFFFF Then
                        Exit Select
                    End If

                    adr = CInt("&H" + Mid(line, 4, 4)) + skipPage - skipAdr
                    If adr >= 0 Then
                        Do While len <> 0
                            N += 2

                            If adr >= 0 Then
                                If adr >= arr.Length Then
                                    Return BOOT_MESSAGE_HEX_FILE_BIG
                                Else
                                    arr(adr) = CByte("&H" + Mid(line, N, 2))
                                End If
                            End If

                            If adr > adrMAX Then
                                adrMAX = adr
                            End If
                            adr += 1
                            len -= 1
                        Loop
                    End If

                Case 4
                    skipPage = CUInt("&H" + Mid(line, 10, 4)) * &H10000

                    If REMAP Then
                        skipPage = skipPage And &HFFFFFF
                    End If

            End Select
        End While
        Finally
            FileClose(numFile)
        End Try
        If (adrMAX <> 0) Then
            ReDim Preserve arr(adrMAX)
        End If
        ' Append True makes "SSS.bin" grow by the whole array on each call.
        My.Computer.FileSystem.WriteAllBytes("SSS.bin", arr, True)
        Return BOOT_MESSAGE_HEX_OPEN_OK

    End Function
    ''' <summary>
    ''' Loads into a buffer of 1024*1024+1 zero bytes, then replaces arr with a copy sized to what
    ''' H2R left. arr is replaced even when an error text comes back, so callers must check the
    ''' string.
    ''' </summary>
    Friend Function HEX_2_ARR(ByRef arr() As Byte, fileHEX As String, Optional skipOffset As Integer = 0, Optional REMAP As Boolean = True) As String
        Dim _arr(1024 * 1024) As Byte
        HEX_2_ARR = H2R(_arr, fileHEX, skipOffset, REMAP)
        ReDim arr(_arr.Length - 1)
        Array.Copy(_arr, arr, _arr.Length)
    End Function
    ''' <summary>
    ''' Parses Intel HEX lines. Only data (type 0) and extended linear address (type 4) records are
    ''' used; every other type, including end-of-file, falls through. It returns
    ''' BOOT_MESSAGE_HEX_OPEN_OK or the error text for a missing, short, unreadable or oversized
    ''' file.
    ''' </summary>
    Friend Function H2R(ByRef arr() As Byte, fileHEX As String, Optional skipOffset As Integer = 0, Optional REMAP As Boolean = True) As String
        If fileHEX = "" Then
            Return BOOT_MESSAGE_HEX_NEED_DEFINE
        End If

        Dim fInfo As New FileInfo(fileHEX)
        If fInfo.Directory.Exists = False Then
            Return BOOT_MESSAGE_HEX_NOT_EXISTS
        End If

        If fInfo.Exists = False Then
            Return BOOT_MESSAGE_HEX_NOT_EXISTS
        End If

        If (fInfo.Length < 10) Then
            Return BOOT_MESSAGE_HEX_IS_EMPTY
        End If

        Dim skipAdr As Integer = skipOffset
        Dim skipPage As Integer = 0
        Dim adr As Long = 0
        Dim adrMAX As Long = 0
        Dim len As Integer = 0

        Try

            Using fs_src = fInfo.OpenRead()
                Using sr As TextReader = New StreamReader(fs_src)

                    Dim N As Byte
                    Dim line As String
                    If REMAP Then
                        skipAdr = skipOffset And &HFFFFFF
                    End If

                    Do
                        line = sr.ReadLine()
                        If line Is Nothing Then
                            Exit Do
                        Else
                            If line.Length = 0 Then
                                ' An empty line aborts the whole load through the Catch block
                                ' below.
                                Throw New Exception("Пустая строка")
                            End If

                            ' Record layout in Mid positions: 2 to 3 byte count, 4 to 7 address, 8
                            ' to 9 type, data from 10. N steps by 2 before each byte read.
                            len = CByte("&H" + Mid(line, 2, 2))
                            N = 8
                            Select Case CByte("&H" + Mid(line, N, 2))
                                Case 0
                                    ' Without REMAP, data in pages above 16 MiB is ignored.
                                    If REMAP = False AndAlso skipPage > &HFFFFFF Then
                                        Continue Do
                                    End If

                                    ' Example: skip 0x1800 and a record at 0x1800 in page 0 land
                                    ' at index 0.
                                    adr = CInt("&H" + Mid(line, 4, 4)) + skipPage - skipAdr
                                    ' A record starting below the skip address is dropped as a
                                    ' whole, even if its tail would reach it.
                                    If adr >= 0 Then
                                        Do While len <> 0
                                            N += 2

                                            If adr >= 0 Then
                                                ' A byte beyond the buffer ends the load with
                                                ' BOOT_MESSAGE_HEX_FILE_BIG. Bytes already written
                                                ' stay in arr.
                                                If adr >= arr.Length Then
                                                    Return BOOT_MESSAGE_HEX_FILE_BIG
                                                Else
                                                    arr(adr) = CByte("&H" + Mid(line, N, 2))
                                                End If
                                            End If

                                            If adr > adrMAX Then
                                                adrMAX = adr
                                            End If
                                            adr += 1
                                            len -= 1
                                        Loop
                                    End If

                                Case 4
                                    ' The upper 16 address bits times 0x10000. With REMAP, page
                                    ' 0x0801 becomes 0x010000, so a record at 0x1234 lands at
                                    ' 0x11234 before the skip is subtracted.
                                    skipPage = CUInt("&H" + Mid(line, 10, 4)) * &H10000

                                    If REMAP Then
                                        skipPage = skipPage And &HFFFFFF
                                    End If

                            End Select
                        End If
                    Loop

                    fs_src.Close()
                End Using
            End Using

        Catch ex As Exception
            ' Shows a blocking message box with the stack trace before returning the warning text.
            MsgBox(ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "HEX_2_ARR")
            Return BOOT_MESSAGE_HEX_WARNING
        End Try

        ' Trims the buffer to highest index + 1. If nothing above index 0 was written, the full
        ' buffer is kept.
        If (adrMAX <> 0) Then
            ReDim Preserve arr(adrMAX)
        End If
        ' WriteAllBytes with append False replaces YLT.bin in the current directory on every load,
        ' and a failed write does not stop the load.
        Try
            My.Computer.FileSystem.WriteAllBytes("YLT.bin", arr, False)
        Catch ex As Exception
        End Try
        Return BOOT_MESSAGE_HEX_OPEN_OK
    End Function

    ''' <summary>
    ''' Bitwise reflected CRC-32 with polynomial 0xEDB88320, taken from offset to the end of the
    ''' array. It starts from the given value, and no final inversion is applied.
    ''' </summary>
    Public Function CalculateCRC32(ByRef _arr() As Byte, Optional ByVal crc As UInteger = 0, Optional ByVal offset As Integer = 0) As UInteger
        Dim my_byte As UInteger
        Const poly As UInteger = &HEDB88320UI

        For offs As Integer = offset To UBound(_arr)
            my_byte = _arr(offs)
            crc = crc Xor my_byte
            For i As Integer = 0 To 7
                If (crc And &H1) = 1 Then
                    crc = (crc >> 1) Xor poly

                Else
                    crc = (crc >> 1)
                End If

            Next
        Next
        Return crc

    End Function
    ''' <summary>
    ''' Bitwise MSB-first CRC-8 with polynomial 0x31, taken from offset to the end of the array. It
    ''' starts from the given value. Shifting a Byte drops bit 7, which keeps the result within 8
    ''' bits.
    ''' </summary>
    Public Function CalculateCRC8(ByRef _arr() As Byte, Optional crc As Byte = 0, Optional offset As Integer = 0) As Byte
        Dim my_byte As Byte
        ' 0x8C is the bit-reversed form of 0x31. This loop shifts left, so it uses 0x31.
        Const poly As Byte = &H31 '  0x8C

        For offs As Integer = offset To UBound(_arr)
            my_byte = _arr(offs)
            crc = crc Xor my_byte

            For i As Integer = 0 To 7
                If (crc And &H80) Then
                    crc = (crc << 1) Xor poly
                Else
                    crc <<= 1
                End If
            Next
        Next
        Return crc
    End Function

End Module
