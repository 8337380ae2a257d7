''' <summary>
''' Drives in-system programming of a CAN-connected microcontroller node over two loader channels.
''' The ISP channel is addressed by the node's CRIS group, with ids of CRIS*16 plus a command
''' nibble. The smart-boot channel is reached through g_id with flag &amp;H80. Entry points such as
''' ISP_PRG_BOOT_NND and SMART_PRG_APP_NND set g_XAF.NND and CRIS, switch the chip into the needed
''' mode, then stream Intel HEX data through ISP_FlashBlock or SmartFlashBlock as send/await-reply
''' exchanges. All exchanges share the frame buffer can_arr, the timeout flag bTimeOut and
''' byteChipMode, which HEX_2_FLASH reads to pick a writer, so a mode switch must come before
''' flashing.
''' </summary>
Public Module modCC01
    ''' <summary>
    ''' Fuse image of the node being worked on; entry points fill NND and CRIS before any mode
    ''' switch, and the mode and message functions read them from here rather than from parameters.
    ''' </summary>
    Public g_XAF As XAF
    ''' <summary>
    ''' Current ChipMode value; HEX_2_FLASH dispatches on it, and with none it stops parsing at the
    ''' first block flush.
    ''' </summary>
    Public byteChipMode As Byte
    Dim TimerAPP As Threading.Timer
    ''' <summary>
    ''' Delay in milliseconds between the end of an application upload and the jump command in
    ''' SMART_PRG_APP_NND.
    ''' </summary>
    Const TO_START_APP As Int32 = 500

#Region "const"
    Dim delay_chip As Integer = 250

    ' NEW sm_boot_v3
    '=================================================
    Friend page_FLASH As Integer = 32 '32
    Friend page_I2C As Integer = 64 '64
    ''' <summary>
    ''' Reply value ChipModeISP waits for on the select-mode id before it accepts the node as being
    ''' in ISP mode.
    ''' </summary>
    Friend _AtmelBootVersion As Integer = 4
    '=================================================

    Friend _AdrSmartBoot As Integer = &H7000
    ''' <summary>
    ''' Evaluates to &amp;H700F; ISP_MAKE_BOOT writes this address after &amp;H02 into the three
    ''' bytes at _AdrIntCAN.
    ''' </summary>
    Friend _AdrIntCANBoot As Integer = _AdrSmartBoot + 15
    ''' <summary>
    ''' Highest flash address, so flash images are _AdrFlashEnd + 1 = 32768 bytes; the region from
    ''' _AdrSmartBoot to here (4096 bytes) holds the smart boot and is skipped by smart-mode
    ''' application uploads.
    ''' </summary>
    Friend _AdrFlashEnd As Integer = &H7FFF
    Friend _AdrAtmelBoot As Integer = &HF800
    ''' <summary>
    ''' Start address sent by SMART_JMP_ADR after an application upload.
    ''' </summary>
    Friend _AdrChipApp As Integer = &H100 '0x100
    Friend _AdrIntCAN As Integer = &H3B
    ''' <summary>
    ''' Last EEPROM byte; ISP_MAKE_BOOT stores a byte_CRYTICAL marker here.
    ''' </summary>
    Friend _AdrEEEnd As Integer = &H7FF
#End Region

#Region "CHIP_MODE_MACHIN"
    'Change mode to _mode
    Friend Function NewChipMode(_mode As ChipMode) As Byte
        ' Store first, then raise the event, so handlers that read byteChipMode already see the
        ' new mode.
        byteChipMode = _mode
        evCAN.CauseEvent_NewChipMode(_mode)
    End Function
    'GoTo ISP MODE from SMART BOOT 

    Friend Function Go_ModeSmart() As Byte
        ' Assumed failure until a path reaches the end; the timeout branch exits with _WARNING
        ' still set.
        Go_ModeSmart = _WARNING

        ' Change mode to none
        NewChipMode(ChipMode.none)
        can_arr(0) = &H55

        Dim _id As Long = g_id(&H10000)
        hwCAN.SendCanMsg(g_can, _id, &H80, 1, can_arr)
        ' &H55 is both the request and the expected echo; an echo means the smart boot answered
        ' directly and the ISP fallback is skipped.
        Do While (evCAN.WaitMessage(_id, False, 1000) <> &H55)

            'MCU not work
            If bTimeOut Then GoTo sBOOT
        Loop

sBOOT:
        If bTimeOut Then

            ' Fallback when the smart boot does not answer: enter ISP and write command 3,1 with
            ' the smart-boot start address, then allow 50 ms for the chip to restart into it.
            If ChipModeISP(g_XAF.NND, g_XAF.CRIS) = _OK Then
                MacroArrData(3, 1, HByte(_AdrSmartBoot), Lbyte(_AdrSmartBoot))
                hwCAN.SendCanMsg(g_can, g_id_ISP(commandISP.ID_WRITE_COMMAND), 0, 4, can_arr)
                Delay_ms(50)
            End If

            ' bTimeOut is checked again after the fallback; only if it is still set is the attempt
            ' reported as failed.
            If bTimeOut Then
                PrintMessage(byteHEX(g_XAF.NND) & " - Smart mode error ...", "Red")
                NewChipMode(ChipMode.none)
                Exit Function
            End If
        End If

        NewChipMode(ChipMode.Smart)

        Go_ModeSmart = _OK
    End Function


    'GoTo ISP MODE

    Friend Function Go_ModeISP() As Byte
        Dim _id As Long
        _id = g_id(&H10000)

        ' For NND 255 the two smart-channel requests are skipped and only the ISP select exchange
        ' runs.
        If g_XAF.NND <> 255 Then
            can_arr(0) = &HAA
            hwCAN.SendCanMsg(g_can, _id, &H80, 1, can_arr)
            ' A timeout here only ends the wait; the &HF8 request and the ISP select are still
            ' attempted.
            Do While (evCAN.WaitMessage(_id, False, waitShort) <> &HAA)
                If bTimeOut Then Exit Do
            Loop

            can_arr(0) = &HF8
            hwCAN.SendCanMsg(g_can, _id, &H80, 1, can_arr)

            Do While (evCAN.WaitMessage(_id, False, waitShort) <> &HF8)
                If bTimeOut Then Exit Do
            Loop
        End If

        Go_ModeISP = _OK

        ' The outcome rests only on the ISP select exchange, so a silent node still reaches ISP if
        ' it already sits in its ISP loader.
        If ChipModeISP(g_XAF.NND, g_XAF.CRIS) <> _OK Then
            Go_ModeISP = _WARNING

            PrintMessage(byteHEX(g_XAF.NND) & " - ISP mode error ...", "Red")
            ' Change mode to none
            NewChipMode(ChipMode.none)
        Else
            ' Set mode ISP
            NewChipMode(ChipMode.ISP)

        End If
    End Function
    'CHANGE CHIP MODE

    Friend Function ChipModeISP(_nnd As Byte, _cris As Byte) As Byte
        ChipModeISP = _WARNING

        Dim _id As Long
        Do
            can_arr(0) = _nnd
            ' Low nibble 0 in the CRIS group is the select-mode id; for CRIS 3 the id is &H30.
            _id = &H0 + (_cris * 16)
            hwCAN.SendCanMsg(g_can, _id, 0, 1, can_arr)
            ' Waits for a reply equal to _AtmelBootVersion; a timeout returns _WARNING at once.
            Do While (evCAN.WaitMessage(_id, False, 1000) <> _AtmelBootVersion)
                If bTimeOut Then
                    Exit Function
                End If
            Loop
        Loop While Not (can_arr(1) = 1)

        ChipModeISP = _OK
    End Function

#End Region

#Region "PROGRAMMING"

    ' Programming BOOT, XAF[Fuses] & Chip Erase ...
    Friend Sub ISP_PRG_BOOT_NND(_nnd As Byte)

        g_XAF.NND = _nnd
        g_XAF.CRIS = find_CRIS(_nnd)
        ' Each step runs only if the previous one returned _OK; the final jump command is sent
        ' without awaiting a reply.
        If Go_ModeISP() <> _OK Then Exit Sub
        If ISP_MAKE_BOOT(g_XAF.NND, g_XAF.CRIS) <> _OK Then Exit Sub
        ISP_GO_SMART_BOOT()
    End Sub

    'Flash Boot EEPROM and FUSES
    Friend Function ISP_MAKE_BOOT(_nnd As Byte, _cris As Byte) As Byte
        ' Dir returns an empty string for a missing file, so programming never starts without a
        ' boot image.
        If Len(Dir(g_BootFile)) = 0 Then
            PrintMessage("Boot File ?", "Red")
            Return _WARNING
        End If

        If ChipModeISP(_nnd, _cris) = _OK Then
            byteChipMode = ChipMode.ISP
            PrintMessage(Right("0" & Hex(g_XAF.NND), 2) & " - Erase ... ", "DarkGray")

            ' Erase chip
            ISP_CHIP_ERASE(_cris)

            Dim timer_start As Double

            Dim tmpARR As Byte()

            ReDim tmpARR(0)
            ' _PRG_BOOT goes into the last EEPROM byte before any flash write and is replaced by
            ' _MODE_SMART only after every step passes, so an interrupted run leaves the _PRG_BOOT
            ' marker on the chip.
            tmpARR(0) = byte_CRYTICAL._PRG_BOOT
            ISP_FlashBlock(_AdrEEEnd, tmpARR, TypeFlash._EEPROM)

            ' Time programming
            timer_start = DateAndTime.Timer

            PrintMessage(Right("0" & Hex(g_XAF.NND), 2) & " - Boot PRG ... ", "DarkGray")

            Dim i_FILE As Long = 0
            Dim i_ARR As Long = 0

            Dim byteArray() As Byte
            ' The image spans the whole 32 KB flash and is pre-filled with &HFF, so addresses
            ' absent from the boot file are written as &HFF.
            ReDim byteArray(_AdrFlashEnd)
            Do Until i_FILE = UBound(byteArray) + 1
                byteArray(i_FILE) = &HFF
                i_FILE = i_FILE + 1
            Loop
            ' Создаем массив boot a
            HEX_2_ARR(byteArray, g_BootFile)

            ' Выделяем 256 байт 
            Dim wrArray() As Byte
            ' Only the first 256 bytes and the smart-boot region are written; bytes between &H100
            ' and &H6FFF in the boot file are parsed but not sent.
            ReDim wrArray(255)
            Do Until i_ARR = UBound(wrArray) + 1
                wrArray(i_ARR) = byteArray(i_ARR)
                i_ARR = i_ARR + 1
            Loop
            ISP_FlashBlock(&H0, wrArray, TypeFlash._FLASH)

            ' BOOT CALL BOOT
            ReDim wrArray(_AdrFlashEnd - _AdrSmartBoot)
            ' BOOT COPY
            i_FILE = _AdrSmartBoot
            i_ARR = 0
            Do Until i_ARR = UBound(wrArray) + 1
                wrArray(i_ARR) = byteArray(i_FILE)
                i_FILE = i_FILE + 1
                i_ARR = i_ARR + 1
            Loop
            ' With _AdrSmartBoot &H7000 the block is 4096 bytes; ISP_FlashBlock writes it as
            ' &H7000-&H707F and then &H7080-&H7FFF.
            ISP_FlashBlock(_AdrSmartBoot, wrArray, TypeFlash._FLASH)
            If bTimeOut Then
                PrintMessage(Right("0" & Hex(g_XAF.NND), 2) & " - Boot BAD ", "Red")
            Else
                ' Elapsed seconds are cut to two decimals: 3.4567 gives 345.67, Int gives 345, and
                ' the result is 3.45.
                PrintMessage(Right("0" & Hex(g_XAF.NND), 2) & " - Boot OK ... " & CStr(Int(CStr(DateAndTime.Timer - timer_start) * 100) / 100) & " sec", "DarkGray")
            End If

            ' Three bytes are written at _AdrIntCAN: &H02 followed by the split of _AdrIntCANBoot
            ' (&H700F).
            ReDim wrArray(2)
            wrArray(0) = &H2
            wrArray(1) = HByte(_AdrIntCANBoot)
            wrArray(2) = Lbyte(_AdrIntCANBoot)

            If Not bTimeOut Then ISP_FlashBlock(_AdrIntCAN, wrArray, TypeFlash._FLASH)

            ' Sets the address to start up the boot loader and XAF

            If Not bTimeOut Then ISP_WR_XAF_BYTE(_cris, byte_XAF.SBV, HByte(_AdrSmartBoot))

            '1
            ' Sets 1 (SPI mode)
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_cris, byte_XAF.EB, 1)

            ' Init Hardware Byte
            If Not bTimeOut Then ISP_WR_HARDWARE_BYTE(_cris, &HB8)

            ' Init CANBT1
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_cris, byte_XAF.CANBT1, CByte(default_XAF.CANBT1))
            ' Init CANBT2
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_cris, byte_XAF.CANBT2, CByte(default_XAF.CANBT2))
            ' Init CANBT3
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_cris, byte_XAF.CANBT3, CByte(default_XAF.CANBT3))

            ' The _MODE_SMART marker is written only when no step timed out; otherwise the
            ' _PRG_BOOT marker stays.
            If bTimeOut Then Return _WARNING
            ' tmpARR is set again because ISP_FlashBlock overwrites the front of the array it is
            ' given.
            tmpARR(0) = byte_CRYTICAL._MODE_SMART
            ISP_FlashBlock(_AdrEEEnd, tmpARR, TypeFlash._EEPROM)

            Return _OK
        Else
            Return _ERR
        End If

    End Function
    ' Quick ? Writing XAF Manufactured, DEVICES IDs, AND SERIAL NUMBER

    Friend Function ISP_MAKE_XAF(_xaf As XAF) As Byte
        ISP_MAKE_XAF = _WARNING

        ' Each write below is skipped once bTimeOut is set, so the first failed write stops the
        ' rest and leaves _WARNING as the result.
        If ChipModeISP(g_XAF.NND, g_XAF.CRIS) = _OK Then

            ' Sets ManufID
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.ManufID, _xaf.ManufID)

            ' Sets DevID_1
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.DevID_1, _xaf.DevID_1)

            ' Sets DevID_2
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.DevID_2, _xaf.DevID_2)

            ' Sets DevID_3
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.DevID_3, _xaf.DevID_3)

            ' CanBT1
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.CANBT1, _xaf.CANBT1)

            ' CanBT2
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.CANBT2, _xaf.CANBT2)

            ' CanBT3
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, byte_XAF.CANBT3, _xaf.CANBT3)


            ' Sets Serial_0
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 33, _xaf.Serial_0)

            ' Sets Serial_1
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 34, _xaf.Serial_1)

            ' Sets Serial_2
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 35, _xaf.Serial_2)

            ' Sets Serial_3
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 36, _xaf.Serial_3)


            ' Sets Serial_4
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 37, _xaf.Serial_4)

            ' Sets Serial_5
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 38, _xaf.Serial_5)

            ' Sets Serial_6
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 39, _xaf.Serial_6)

            ' Sets Serial_7
            If Not bTimeOut Then ISP_WR_XAF_BYTE(_xaf.CRIS, 40, _xaf.Serial_7)

            ' The literal XAF addresses 33 to 40 used above are byte_XAF.Serial (&H21) plus 0 to
            ' 7.
            If Not bTimeOut Then ISP_MAKE_XAF = _OK
        End If

    End Function

    ' Quick ? New XAF
    Public Function NEW_XAF(_strucNND As strucNND) As XAF
        Dim _XAF As XAF
        ' DateAndTime.Timer counts seconds since midnight; the Long assignment rounds it.
        Dim _time As Long = DateAndTime.Timer

        ' NND & CRIS
        _XAF.NND = _strucNND.NND
        ' Fields not set below (BSB, EB, SBV, SSB) keep the structure's zero defaults.
        _XAF.CRIS = find_CRIS(_strucNND.NND)

        '           system numbers
        ' -----------------
        ' ManufID 88
        _XAF.ManufID = default_XAF.ManufID
        ' DevID_1 215
        _XAF.DevID_1 = default_XAF.DevID_1
        ' DevID_2 247
        _XAF.DevID_2 = default_XAF.DevID_2
        ' DevID_3 255
        _XAF.DevID_3 = default_XAF.DevID_3

        '           BIT CONECTION
        ' -----------------
        ' CANBT1&H6
        _XAF.CANBT1 = default_XAF.CANBT1
        ' CANBT2&H4
        _XAF.CANBT2 = default_XAF.CANBT2
        ' CANBT3&H36
        _XAF.CANBT3 = default_XAF.CANBT3

        '           serial NUMBER
        _XAF.Serial_0 = (CByte(Val(Right(CStr(Year(Now)), 1)) * 16) + CByte(Month(Now)))
        ' Serial_0 above packs the last year digit into the high nibble and the month into the low
        ' one; digit 7 and month 3 give 7*16+3 = 115 (&H73).
        _XAF.Serial_1 = DateAndTime.Day(Now)
        ' Halving the seconds count keeps it at most 43200, below 65536, so it fits the two bytes
        ' produced by HByte and Lbyte.
        _XAF.Serial_2 = HByte(CInt(_time / 2))
        _XAF.Serial_3 = Lbyte(CInt(_time / 2))
        '-----------------
        ' BYTE ManufactureCode
        _XAF.Serial_4 = _strucNND.idManuf
        ' BYTE DeviceTypeid MCU
        _XAF.Serial_5 = _strucNND.idMCU
        ' Serial_4 to Serial_7 come from the caller's strucNND, so they are the same for every
        ' chip built from one record.
        _XAF.Serial_6 = _strucNND.OBJs
        ' BYTE ModelID
        _XAF.Serial_7 = _strucNND.OBJmodel

        NEW_XAF = _XAF
    End Function
#End Region

#Region "ISP_BYTES_XAF"
    ''' <summary>
    ''' Writes a byte array through the ISP channel: a start frame gives flash type and the first
    ''' and last address, then data follows in frames of up to 8 bytes, each awaiting a reply. The
    ''' front of _Arr is overwritten, so callers must not reuse its contents.
    ''' </summary>
    Friend Function ISP_FlashBlock(_Adr As Long, _Arr() As Byte, _Flash As modCAN.TypeFlash) As Byte
        Dim i_FLASH As Long = _Adr
        Dim ES As Long       'end  address
        Dim Ix As Long        'index for FILE
        Dim nByte As Long    'amount of byte
        Dim Ir As Long        'index for ARR

        ISP_FlashBlock = _WARNING
        nByte = UBound(_Arr) + 1
        Ir = 0
        ' Only a message is printed; the write still proceeds past &H8000.
        If ((i_FLASH + nByte) > &H8000) And _Flash = modCAN.TypeFlash._FLASH Then
            PrintMessage("Big boot (out 0x8000) ...", "Red")
        End If
        ' The first range ends at the 128-byte boundary when the block crosses one: for &H7000 and
        ' 4096 bytes, Int(32767/128)=255 > 224, so ES = 225*128-1 = &H707F. A block inside one
        ' 128-byte row (such as &H3B with 3 bytes, ES &H3D) is sent as one range.
        If Int((i_FLASH + nByte - 1) / 128) > Int(i_FLASH / 128) Then
            ES = Int(i_FLASH / 128 + 1) * 128 - 1
        Else
            ES = i_FLASH + nByte - 1
        End If

        Do Until i_FLASH = ES + 1
            Dim _id As Long
            _id = g_id_ISP(commandISP.ID_PROG_START)
            MacroArrData(_Flash, HByte(i_FLASH), Lbyte(i_FLASH), HByte(ES), Lbyte(ES))
            hwCAN.SendCanMsg(g_can, _id, 0, 5, can_arr)
            ' Any reply other than _WARNING counts as acknowledged; a timeout returns _WARNING
            ' with part of the block written.
            Do While (evCAN.WaitMessage(_id, True, 1000) = _WARNING)
                If bTimeOut Then
                    Exit Function
                End If
            Loop

            Ix = ES - i_FLASH + 1
            While Ix <> 0
                Dim _id_write As Long
                Dim nSend As Byte = 0
                While Not (nSend = 8) And Not (Ix = 0)
                    ' Bytes are packed into the front of _Arr for sending; Ir is never below
                    ' nSend, so no byte is overwritten before it is read.
                    _Arr(nSend) = _Arr(Ir)
                    nSend = nSend + 1
                    Ir = Ir + 1
                    Ix = Ix - 1
                End While

                _id_write = g_id_ISP(commandISP.ID_PROG_DATA)
                hwCAN.SendCanMsg(g_can, _id_write, 0, nSend, _Arr)
                Do While (evCAN.WaitMessage(_id_write, True, 1000) = _WARNING)
                    If bTimeOut Then
                        Exit Function
                    End If
                Loop
            End While

            i_FLASH = ES + 1
            ' After the first range, the next one runs from the boundary to the block's last
            ' address in a single start frame.
            ES = _Adr + nByte - 1
        Loop

        ISP_FlashBlock = _OK

    End Function

    Friend Function ISP_WR_XAF_BYTE(_cris As Byte, _xaf_adr As Byte, _xaf_val As Byte) As Byte
        Dim _id As Long
        ISP_WR_XAF_BYTE = _WARNING

        ' Low nibble 4 in the CRIS group carries the write; the readback below uses nibble 5,
        ' matching ID_WRITE_COMMAND and ID_READ_COMMAND in commandISP.
        _id = &H4 + (_cris * 16)

        MacroArrData(1, _xaf_adr, _xaf_val)
        hwCAN.SendCanMsg(g_can, _id, 0, 3, can_arr)

        ' Must answer _OK else exit error status(_WARNING)
        Do While (evCAN.WaitMessage(_id, True, 1000) <> _OK)
            If bTimeOut Then
                Exit Function
            End If
        Loop

        _id = &H5 + (_cris * 16)

        MacroArrData(1, _xaf_adr)
        hwCAN.SendCanMsg(g_can, _id, 0, 2, can_arr)

        ' The byte is read back and the wait repeats until it equals the written value, so a
        ' stored value that differs ends only by timeout and returns _WARNING.
        Do While (evCAN.WaitMessage(_id, True, 1000) <> _xaf_val)

            If bTimeOut Then
                Exit Function
            End If
        Loop

        ISP_WR_XAF_BYTE = _OK

    End Function
    Friend Function ISP_RD_XAF_BYTE(_cris As Byte, _xaf_adr As Byte) As Byte
        Dim _id As Long
        ISP_RD_XAF_BYTE = _WARNING

        _id = &H5 + (_cris * 16)

        MacroArrData(1, _xaf_adr)
        hwCAN.SendCanMsg(g_can, _id, 0, 2, can_arr)

        ' Any reply other than _WARNING is taken as the byte, and the value is read from the first
        ' byte in can_arr.
        While evCAN.WaitMessage(_id, True, 1000) = _WARNING
            If bTimeOut Then
                Exit Function
            End If
        End While

        ISP_RD_XAF_BYTE = can_arr(0)
    End Function


    Friend Function ISP_WR_HARDWARE_BYTE(_cris As Byte, _xaf_val As Byte) As Byte
        Dim _id As Long
        ISP_WR_HARDWARE_BYTE = _WARNING

        _id = &H4 + (_cris * 16)

        ' Command 2 selects the hardware byte, while XAF bytes use command 1 with their address.
        MacroArrData(2, 0, _xaf_val)
        hwCAN.SendCanMsg(g_can, _id, 0, 3, can_arr)

        ' Must answer _OK else exit error status(_WARNING)
        Do While (evCAN.WaitMessage(_id, True, 1000) <> _OK)
            If bTimeOut Then
                Exit Function
            End If
        Loop

        _id = &H5 + (_cris * 16)

        MacroArrData(2)
        hwCAN.SendCanMsg(g_can, _id, 0, 2, can_arr)

        Do While (evCAN.WaitMessage(_id, True, 1000) = _WARNING)
            If bTimeOut Then
                Exit Function
            End If
        Loop
        ' A readback that differs only prints a warning and still returns _OK, unlike
        ' ISP_WR_XAF_BYTE.
        If (Not (can_arr(0) = _xaf_val)) Then
            PrintMessage("Security Warning ... HB=0x" & Hex(can_arr(0)), "DarkRed")
        End If

        ISP_WR_HARDWARE_BYTE = _OK

    End Function

    Friend Function ISP_RD_HARDWARE_BYTE(_cris As Byte) As Byte
        ISP_RD_HARDWARE_BYTE = _WARNING
        Dim _id As Long

        _id = &H5 + (_cris * 16)
        MacroArrData(2)
        hwCAN.SendCanMsg(g_can, _id, 0, 2, can_arr)

        Do While (evCAN.WaitMessage(_id, True, 1000) = _WARNING)
            If bTimeOut Then
                Exit Function
            End If
        Loop
        ISP_RD_HARDWARE_BYTE = can_arr(0)

    End Function
#End Region

#Region "ISP FLASH"
    ' Erase chips
    Friend Function ISP_CHIP_ERASE(_cris As Byte) As Byte
        ISP_CHIP_ERASE = _WARNING

        Dim _id As Long

        _id = &H4 + (_cris * 16)
        ' Erase uses a 10-second wait per poll, longer than the one-second waits of the other
        ' commands.
        MacroArrData(0, &HFF)
        hwCAN.SendCanMsg(g_can, _id, 0, 2, can_arr)

        Do While (evCAN.WaitMessage(_id, True, 10000) <> _OK)

            If bTimeOut Then
                Exit Function
            End If
        Loop
        ISP_CHIP_ERASE = _OK
    End Function

#End Region

#Region "SMART PRG"
    'GoTo to SmartMODE
    Friend Function ISP_GO_SMART_BOOT() As Byte
        ' _AdrBoot
        MacroArrData(3, 1, HByte(_AdrSmartBoot), Lbyte(_AdrSmartBoot))
        ' The command is sent without awaiting a reply; callers cannot tell whether the chip
        ' started the smart boot.
        hwCAN.SendCanMsg(g_can, g_id_ISP(commandISP.ID_WRITE_COMMAND), 0, 4, can_arr)
    End Function

    'ШИТЬЕ VER3 БОЛЬШИЕ СТРАНИЦЫ
    Private Function SmartFlashBlock(_Adr As Long,
                       _Arr() As Byte,
                       _Flash As modCAN.TypeFlash, pageSize As Byte) As Byte

        ' Writes through the smart-boot channel page by page: one start frame (&H20, type,
        ' address, count) answered with the count, the data frames sent with no per-frame reply,
        ' then one _OK for the page.
        SmartFlashBlock = _WARNING

        Dim i_FLASH As Long = _Adr
        Dim Ix As Long        'index for FILE
        Dim nByte As Long    'amount of byte

        Dim nBlock As Byte

        nByte = UBound(_Arr) + 1
        Ix = 0
        Dim flag_quit As Boolean = False
        Do Until Ix = nByte
            ' Blocks are cut to page boundaries: with pageSize 32, address &H110 (272) and 100
            ' bytes, Int(304/32)=9 > 8, so the first block is 9*32-272 = 16 bytes, then 32, 32 and
            ' 20.
            If nByte - Ix > pageSize Then
                ' Remainder of the page
                nBlock = pageSize
            Else
                ' Block writing
                nBlock = nByte - Ix
            End If

            ' Not cross page block
            If Int((i_FLASH + nBlock) / pageSize) > Int(i_FLASH / pageSize) Then
                nBlock = (Int(i_FLASH / pageSize) + 1) * pageSize - i_FLASH
            End If

            Dim _id As Long
            _id = g_id(&H10000)
            ' Start addres programming
            MacroArrData(&H20, _Flash, HByte(i_FLASH), Lbyte(i_FLASH), nBlock)
            hwCAN.SendCanMsg(g_can, _id, &H80, 5, can_arr)
            ' The smart boot echoes the accepted byte count; any other reply keeps waiting until
            ' timeout.
            Do While (evCAN.WaitMessage(_id, True, 1000) <> nBlock)
                If bTimeOut Then Exit Function
            Loop


            ' The address moves on before the data frames because nBlock is counted down to zero
            ' while they are built.
            i_FLASH = i_FLASH + nBlock

            Do
                Dim nSend As Byte = 0
                While Not (nSend = 8) And Not (nBlock = 0)
                    ' As in ISP_FlashBlock, bytes are packed into the front of _Arr, so the
                    ' caller's array is overwritten.
                    _Arr(nSend) = _Arr(Ix)
                    nSend = nSend + 1
                    Ix = Ix + 1
                    nBlock = nBlock - 1

                    ' The end of the buffer
                    If (Ix = nByte) Then
                        ' Reaching the end of the buffer ends both loops, even if nBlock is not
                        ' yet zero.
                        flag_quit = True
                        Exit While
                    End If
                End While

                _id = g_id(&H12000)
                hwCAN.SendCanMsg(g_can, _id, &H80, nSend, _Arr)
                If flag_quit Then Exit Do
            Loop While (Not (nBlock = 0))


            ' The page acknowledgment is awaited on the data id; a timeout returns _WARNING with
            ' earlier pages written.
            Do While evCAN.WaitMessage(_id, True, 1000) <> _OK

                If bTimeOut Then
                    Exit Function
                End If
            Loop
        Loop

        SmartFlashBlock = _OK


    End Function

#End Region

#Region "SMART ПЕРЕГРУЗКА ЧИПА"

    Friend Function SMART_PRG_APP_NND(_nnd As Byte, Optional _mess As String = "") As Byte
        g_XAF.NND = _nnd
        g_XAF.CRIS = find_CRIS(_nnd)

        ' Flashing is attempted only after Go_ModeSmart sets Smart mode, which makes HEX_2_FLASH
        ' use SmartFlashBlock and skip the smart-boot region.
        If Go_ModeSmart() = _OK Then

            If HEX_2_FLASH(modCAN.TypeFlash._FLASH, g_HexFile, _mess) Then
                If (bTimeOut) Then
                    Exit Function
                End If

                If (isStartApp) Then
                    bTimeAPP = True
                    Dim _func As New Threading.TimerCallback(AddressOf OnTimerAPP)
                    ' A one-shot timer clears bTimeAPP after TO_START_APP ms; the empty loop below
                    ' spins on that flag, so the jump is sent after the delay on the calling
                    ' thread.
                    TimerAPP = New Threading.Timer(_func, Nothing, TO_START_APP, 0)

                    Do
                    Loop While bTimeAPP
                    SMART_JMP_ADR(_AdrChipApp)
                    TimerAPP.Dispose()
                    TimerAPP = Nothing
                End If

            End If
        End If

    End Function
    ''' <summary>
    ''' Set before the timer is created and cleared only by OnTimerAPP on a timer thread.
    ''' </summary>
    Dim bTimeAPP As Boolean = False
    Private Sub OnTimerAPP(State As Object)
        bTimeAPP = False
    End Sub
    Friend Sub SMART_PRG_APP_CRIS(_cris As Byte)



    End Sub

    Friend Sub SMART_JMP_ADR(_adr As Integer)

        Dim _id As Long

        _id = g_id(&H10000)

        ' byteWaitRequest is set to the jump command code before the frame goes out; no reply is
        ' awaited here.
        byteWaitRequest = &HFA

        MacroArrData(&HFA,
                HByte(_adr),
                Lbyte(_adr))
        hwCAN.SendCanMsg(g_can, _id, &H80, 3, can_arr)

        PrintMessage(byteHEX(g_XAF.NND) & " - START APP", "Black")

    End Sub

    Friend Sub SMART_ERASE_PAGES(_flash As TypeFlash, _adr As Long, _pages As Byte)
        PrintMessage("Erase ... ", "DarkGray")

        Dim _id As Long

        _id = g_id(&H10000)

        ' Command &HEE with flash type, start address and page count; the smart boot echoes &HEE
        ' when done, and each wait allows 5 seconds.
        MacroArrData(&HEE, _flash, HByte(_adr), Lbyte(_adr), _pages)

        hwCAN.SendCanMsg(g_can, _id, &H80, 5, can_arr)
        Do While (evCAN.WaitMessage(_id, True, 5000) <> &HEE)
            If bTimeOut Then
                Exit Sub
            End If
        Loop

        PrintMessage("Erase OK ", "DarkGray")
    End Sub


#End Region


#Region "HEX_2_FLASH"
    ''' <summary>
    ''' Parses an Intel HEX file line by line, gathers address-contiguous data records into Arr, and
    ''' writes each run with the writer chosen by byteChipMode. Returns True only if no timeout is
    ''' set at the end.
    ''' </summary>
    Friend Function HEX_2_FLASH(_flash As modCAN.TypeFlash, _HexFile As String, Optional _mess As String = "") As Boolean
        Dim i_file As Long
        Dim Ii As Long = 0
        Dim Id As Long = 0
        Dim nByte As Long
        Dim Arr() As Byte
        Dim BeginArr As Boolean
        Dim Ir As Integer


        Dim strLine As String
        Dim strFlash As String
        Dim SS As Long
        Dim timer_start As Double

        If _HexFile = Nothing Then
            PrintMessage("Error HEX file ... ", "Red")
            Exit Function
        End If
        If _HexFile = "" Then
            PrintMessage("Error HEX file ... ", "Red")
            Exit Function
        End If
        If Dir(_HexFile) = "" Then
            PrintMessage("Error HEX file ... ", "Red")
            Exit Function
        End If

        i_file = 0
        Ii = 0
        Id = 0
        nByte = 0
        ReDim Arr(0)
        BeginArr = True

        ' Timer start
        strFlash = Mid(_flash.ToString, 2, Len(_flash.ToString) - 1)

        timer_start = DateAndTime.Timer
        If _mess = "" Then
            PrintMessage(byteHEX(g_XAF.NND) & " - " & strFlash & " PRG ... ", "DarkGray")
        Else
            PrintMessage(_mess, "DarkGray")
        End If


        ' Get the file number
        Dim fileFree As Integer = FreeFile()
        ' Open file for reading
        FileOpen(fileFree, _HexFile, OpenMode.Input)
        Try

        Do While Not EOF(fileFree)
            ' Read line
            strLine = LineInput(fileFree)

            ' Record layout after the colon: characters 2-3 are the byte count, 4-7 the address
            ' and 8-9 the type; for ":10010000..." that is 16 bytes at &H0100, type 00.
            nByte = CByte("&H" & Mid(strLine, 2, 2))
            i_file = CLng("&H" & Mid(strLine, 4, 4))

            If BeginArr Then
                Ii = i_file
                BeginArr = False
            End If
            ' When Arr holds no data yet, the run starts at the current record's address.
            If Id = 0 Then Ii = i_file
            ' A record that does not continue the run flushes Arr first. The end-of-file record
            ' (address 0) normally breaks contiguity, which is what writes the last run.
            If Not (i_file = Ii + Id) Then

                Select Case byteChipMode
                    Case ChipMode.ISP
                        If Not (ISP_FlashBlock(Ii, Arr, modCAN.TypeFlash._FLASH) = _OK) Then
                            If bTimeOut Then
                                Exit Do
                            End If
                        End If
                    Case ChipMode.Smart
                        Select Case _flash
                            Case modCAN.TypeFlash._FLASH
                                ' In Smart mode, flash runs starting at or above _AdrSmartBoot are
                                ' dropped, so the smart boot never overwrites itself.
                                If (Ii >= _AdrSmartBoot) Then GoTo noBoot

                                If Not (SmartFlashBlock(Ii, Arr, modCAN.TypeFlash._FLASH, page_FLASH) = _OK) Then
                                    If bTimeOut Then
                                        Exit Do
                                    End If
                                End If
                            Case modCAN.TypeFlash._I2C

                                If Not (SmartFlashBlock(Ii, Arr, modCAN.TypeFlash._I2C, page_I2C) = _OK) Then
                                    If bTimeOut Then
                                        Exit Do
                                    End If
                                End If
                        End Select
                    ' With no ISP or Smart mode, parsing stops at the first flush and nothing is
                    ' written.
                    Case Else
                        Exit Do
                End Select
noBoot:
                Ii = i_file
                Id = 0
                ReDim Arr(0)

            End If

            SS = 8

            ' Only data records (type 00) are stored; other record types contribute no bytes,
            ' though their address still counts for contiguity.
            If CByte("&H" & Mid(strLine, SS, 2)) = 0 Then
                ReDim Preserve Arr(Id + nByte - 1)

                Ir = 0
                Do Until Ir = nByte
                    ' Извлечение
                    SS = SS + 2
                    ' SS is advanced before each read, so the first byte comes from characters
                    ' 10-11, after the type field.
                    Arr(Id) = CByte("&H" & Mid(strLine, SS, 2))
                    Ir = Ir + 1
                    Id = Id + 1
                Loop
            End If
        Loop

        Finally
        ' Close file
        FileClose(fileFree)
        End Try

        ' The result depends only on bTimeOut, so a run that was dropped or a non-timeout failure
        ' still reports OK.
        If bTimeOut Then
            PrintMessage(byteHEX(g_XAF.NND) & " - " & strFlash & " BAD ", "Red")
            Return False
        Else
            PrintMessage(byteHEX(g_XAF.NND) & " - " & strFlash & " OK ... " & CStr(Int(CStr(DateAndTime.Timer - timer_start) * 100) / 100) & " sec", "Black")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies every data record of a HEX file straight into _arr at its record address. The caller
    ''' must size the array to cover all addresses; HEX_2_FLASH and this routine share the record
    ''' parsing rules.
    ''' </summary>
    Private Sub HEX_2_ARR(_arr() As Byte, Optional _HexFile As String = "")
        If _HexFile = "" Then _HexFile = g_HexFile

        Dim I_ As Long
        Dim nByte As Long
        Dim S As Byte
        Dim strLine As String


        If _HexFile = "" Then
            PrintMessage("Error HEX file ... ", "Red")
            Exit Sub
        End If

        I_ = 0
        nByte = 0

        ' Open file for reading
        FileOpen(1, _HexFile, OpenMode.Input)
        Try

        Do While Not EOF(1)
            ' Read line
            strLine = LineInput(1)

            nByte = CByte("&H" & Mid(strLine, 2, 2))
            I_ = CLng("&H" & Mid(strLine, 4, 4))
            S = 8
            If CByte("&H" & Mid(strLine, S, 2)) = 0 Then
                Do Until nByte = 0
                    S = S + 2
                    _arr(I_) = CByte("&H" & Mid(strLine, S, 2))
                    I_ = I_ + 1
                    nByte = nByte - 1
                Loop
            End If
        Loop

        Finally
        ' Close file
        FileClose(1)
        End Try
    End Sub

#End Region

#Region "STRUCTURE"
    ''' <summary>
    ''' NND range paired with the HEX file used for it.
    ''' </summary>
    Public Structure CRIS_NND_STRUCT

        Public min_NND As Byte
        Public max_NND As Byte

        ' File boot for      band
        Public HexFile As String
    End Structure
    Public structCRIS_NND() As CRIS_NND_STRUCT

    Public Enum ChipMode As Integer
        none = 0
        ISP = 1
        Smart = 2
        User = 3
    End Enum

#Region "TYPE_MESSAGE"
    ''' <summary>
    ''' Message codes for programming requests; the _W_START members differ by &amp;H2 from their
    ''' plain counterparts.
    ''' </summary>
    Friend Enum CommandMessage
        _APP_PRG_NND = &H10
        _APP_PRG_CRIS = &H11
        _APP_PRG_NND_W_START = &H12
        _APP_PRG_CRIS_W_START = &H13
        _BOOT_PRG_NND = &H14
        _BOOT_PRG_ALL = &H15

        _FLASH_SOCK_NND = &H20
        _FLASH_SOCK_NND_W_START = &H22
    End Enum

#End Region

#Region "ISP_COMMAND"
    ' ID protocol ISP (in HEX format)
    Enum commandISP As Byte

        ' ХОСТ => МОСТ   Send command(see CWhat)
        ' МОСТ => Icrystal  Nothing
        ' ХОСТ <= МОСТ   KMODE(0x0A) or KPROG(0x0B)
        ' Icrystal => МОСТ  Nothing
        ID_SELECT_MODE = &H0

        ' ХОСТ => МОСТ  Send addres & quantity
        ' МОСТ => Icrystal  Send addres & quantity
        ' ХОСТ <= МОСТ   KOK(0x02) or KERROR(0x0E)
        ' Icrystal <= МОСТ  KOK(0x02) or KERROR(0x0E)
        ID_PROG_START

        ' ХОСТ => МОСТ  DATA
        ' МОСТ => Icrystal  DATA
        ' ХОСТ <= МОСТ   KOK(0x02) or KERROR(0x0E)
        ' Icrystal <= МОСТ  KOK(0x02) or KERROR(0x0E)
        ID_PROG_DATA

        ' ХОСТ => МОСТ  Nothing
        ' МОСТ => Icrystal  Nothing
        ' ХОСТ <= МОСТ   Data
        ' Icrystal <= МОСТ  Data
        ID_DISPLAY_DATA

        ' ХОСТ => МОСТ  Nothing
        ' МОСТ => Icrystal  Send byte on write
        ' ХОСТ <= МОСТ   Nothing
        ' Icrystal <= МОСТ  Nothing
        ID_WRITE_COMMAND

        ' ХОСТ => МОСТ  Send Nothing
        ' МОСТ => Icrystal  Send Nothing
        ' ХОСТ <= МОСТ   KERROR(0x0E), byte answer on  read
        ' Icrystal <= МОСТ  KOK(0x02), byte answer on read
        ID_READ_COMMAND

        ' ХОСТ => МОСТ  Nothing
        ' МОСТ => Icrystal  Nothing
        ' ХОСТ <= МОСТ   Data error
        ' Icrystal <= МОСТ  Nothing
        ID_ERROR

    End Enum
#End Region

#End Region

#Region "XAF"
    'Структура отвечающая за передаваемые команды
    'Структура eXtremally Allocated Fuses
    Public Structure XAF
        Public NND As Byte
        Public CRIS As Byte
        Public CANBT1 As Byte
        Public CANBT2 As Byte
        Public CANBT3 As Byte
        Public BSB As Byte
        Public EB As Byte
        Public SBV As Byte
        Public SSB As Byte
        Public ManufID As Byte
        Public DevID_1 As Byte
        Public DevID_2 As Byte
        Public DevID_3 As Byte
        Public Serial_0 As Byte
        Public Serial_1 As Byte
        Public Serial_2 As Byte
        Public Serial_3 As Byte
        Public Serial_4 As Byte
        Public Serial_5 As Byte
        Public Serial_6 As Byte
        Public Serial_7 As Byte
    End Structure

    ''' <summary>
    ''' Factory values written by ISP_MAKE_BOOT and copied by NEW_XAF.
    ''' </summary>
    Enum default_XAF As Integer
        BSB = 0
        EB = 1
        SSB = &HFC

        CANBT1 = &H6
        CANBT2 = &H4
        CANBT3 = &H36

        ManufID = &H58
        DevID_1 = &HD7
        DevID_2 = &HF7
        DevID_3 = &HFF
    End Enum
    ''' <summary>
    ''' XAF addresses in the chip, passed as _xaf_adr to ISP_WR_XAF_BYTE; BSB takes the default
    ''' value 0.
    ''' </summary>
    Enum byte_XAF As Integer
        BSB
        SBV = &H1
        SSB = &H5
        EB = &H6

        CANBT1 = &H1C
        CANBT2 = &H1D
        CANBT3 = &H1E

        NND = &H1F
        CRIS = &H20

        ManufID = &H30
        DevID_1 = &H31
        DevID_2 = &H60
        DevID_3 = &H61

        ''' <summary>
        ''' Start of the eight serial bytes; ISP_MAKE_XAF writes Serial_0 to Serial_7 at 33 to 40.
        ''' </summary>
        Serial = &H21
    End Enum

#End Region

    'Структура представляющая сбойный байт ( что мы передаём)
    Friend Enum byte_CRYTICAL
        _ERROR = &H1
        _PRG_BOOT = &H53
        _PRG_APP = &H54

        _MODE_APP = &HA5
        _MODE_SMART = &HA6
        _MODE_ISP = &HA7

        _NOTHING = &HFF

    End Enum
End Module
