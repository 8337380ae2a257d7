' Runs a file-system exchange with one node on one CAN channel. It sends request frames, receives
' reply frames through the shared stream event, and moves through a small state machine. The
' current phase lives in mFAZA and is changed through TimerTO_Start, TimerTO_Stop and the timeout
' handler. The Friend Start methods begin each exchange: drive info, directory listing, or file
' read, write or delete. evMessStream then chains follow-up requests from each reply until the
' exchange ends with eventFS_DriveUpdate, eventFS_DriveDir or eventFS_DriveResult. File contents
' pass through the mARR buffer in blocks no larger than the drive's page_wr, each confirmed by a
' FileBlock frame, and finish with a CRC check and a close request.
Imports SyraVik.modSyraVikFiles
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class clsSyraVikFiles
    ''' <summary>
    ''' Late-bound owner: the constructor registers this instance with it through AddEvents, and
    ''' evDispose unregisters it through RemoveEvents.
    ''' </summary>
    Private parent As Object

    ''' <summary>
    ''' Channel and node this instance talks to; evMessStream drops frames from any other channel or
    ''' source node, and both values address each outgoing frame.
    ''' </summary>
    Private mCAN As Byte
    Private mNND As Byte
    ''' <summary>
    ''' Raised when the drive-info chain started by StartDriveList finishes for a drive.
    ''' eventFS_DriveDir follows a complete listing, eventFS_DriveBlock marks each block step of a
    ''' transfer, and eventFS_DriveResult carries the outcome or error of an exchange. When raised
    ''' from OnTimerTO, it arrives on a thread-pool thread.
    ''' </summary>
    Public Event eventFS_DriveUpdate(id_drive As Integer)
    Public Event eventFS_DriveDir(id_drive As Integer, id_type As Integer)
    Public Event eventFS_DriveBlock(id_drive As Integer)
    Public Event eventFS_DriveResult(_error As CFS_ERROR)

    ''' <summary>
    ''' Timeouts in milliseconds for TimerTO_Start: the default covers command replies, and the
    ''' data-read value is used while waiting for data frames and for the final CRC reply.
    ''' </summary>
    Friend Const CBF_TO_DEFAULT As Integer = 3000
    Friend Const CBF_TO_DATA_READ As Integer = 1000
    Friend Const CBF_TO_DATA_WRITE As Integer = 3000

    ''' <summary>
    ''' Subscribes to the shared evCAN events before registering with the parent, so frames can
    ''' arrive as soon as the handler is attached; evDispose undoes both.
    ''' </summary>
    Sub New(_parent As Object, _can As Byte, _nnd As Byte)
        parent = _parent
        mCAN = _can
        mNND = _nnd
        AddHandler evCAN.evDispose, AddressOf Me.evDispose
        AddHandler evCAN.evSyraVik_MessStream, AddressOf evMessStream
        parent.AddEvents(Me)
    End Sub
    ''' <summary>
    ''' mDisposed makes teardown run once even if evDispose is raised again. Stopping the timer with
    ''' WAIT also returns the phase to idle, and exceptions during teardown are swallowed.
    ''' </summary>
    Protected Friend Sub evDispose()
        If Not mDisposed Then
            Try
                mDisposed = True
                RemoveHandler evCAN.evSyraVik_MessStream, AddressOf evMessStream
                RemoveHandler evCAN.evDispose, AddressOf Me.evDispose
                Call TimerTO_Stop(CFS_FAZA.WAIT)
                parent.RemoveEvents(Me)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub Console_MessStream(_can As Byte, _nnd_source As Byte, _nnd_targ As Byte, _mess As Integer, ByRef _data() As Byte)
        Dim code As mesSyraVikStream
        Dim tmp As String
        code = CType((_mess >> 21) And &HEF, mesSyraVikStream)
        tmp = String.Concat(code.ToString, "             ")
        For n As Integer = 0 To 7
            If _data.Length > n Then
                tmp = _data(n)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only frames from this channel and node addressed to this host pass. The command code is the
    ''' message id shifted right by 21, and only codes with bit &amp;H10 set are handled; that bit
    ''' is cleared before dispatch. The low nibble of the first data byte is taken as the drive id.
    ''' </summary>
    Private Sub evMessStream(_can As Byte, _nnd_source As Byte, _nnd_targ As Byte, _mess As Integer, ByRef _data() As Byte)
        Dim code As mesSyraVikStream
        Dim id As Integer
        Dim s As String
        Dim j As Byte
        If _can <> mCAN OrElse _nnd_source <> mNND OrElse _nnd_targ <> modCAN._ME Then Exit Sub

        code = CType(_mess >> 21, mesSyraVikStream)
        ' Empty frames carry no drive id and are ignored without touching the timer.
        If _data.Length = 0 Then Exit Sub
        id = _data(0) And &HF
        If (code And &H10) <> 0 Then
            code = code And &HEF
            Select Case code
                ' First step of the chain FileDrive, FileExtentions, FileSize, FileFree,
                ' FileQuote. Each step stores its fields in mDRV(id), re-arms the timeout for the
                ' next phase and requests the next item. A 1-byte frame is ignored; any other
                ' length except 8 ends with ERROR_DLC.
                Case mesSyraVikStream.FileDrive
                    'обработка последовательности команд FC и списка дисков (FC сбрасывается после списка дисков)
                    If _data.Length <> 8 Then
                        If _data.Length = 1 Then
                        Else
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                        End If
                    Else
                        ' mDRV grows to cover the highest drive id seen, so unseen ids leave empty
                        ' slots; ReDim Preserve keeps the drives already stored.
                        If mDRV Is Nothing Then
                            ReDim mDRV(id)
                        End If
                        If mDRV.Length - 1 < id Then
                            ReDim Preserve mDRV(id)
                        End If
                        mDRV(id).status = _data(1)
                        mDRV(id).later = ChrW(_data(2))
                        mDRV(id).max_tasks = _data(3)
                        ' Multi-byte fields are little-endian: data(4)=&H34 and data(5)=&H12 give
                        ' max_sort &H1234.
                        mDRV(id).max_sort = (CUShort(_data(5)) << 8) + _data(4)
                        mDRV(id).version = (CUShort(_data(7)) << 8) + _data(6)
                        ' extn is cleared here because each FileExtentions reply appends to it.
                        mDRV(id).extn = ""
                        Call TimerTO_Start(CFS_FAZA.DIR_TYPES)
                        Call SyraVik_StreamDriveCommand(mesSyraVikStream.FileExtentions, id)
                    End If
                ' Extension text can span several frames. Bytes 3 to 7 are appended as characters
                ' until a zero byte, which ends the list and moves on to the FileSize request; a
                ' frame without a zero byte only appends and waits for the next one.
                Case mesSyraVikStream.FileExtentions
                    If _data.Length < 4 Then
                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                        RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                    Else
                        ' Replies for a drive not yet described by a FileDrive reply are rejected
                        ' with ERROR_DRIVE.
                        If mDRV Is Nothing OrElse id > mDRV.Length - 1 Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DRIVE)
                        Else
                            mDRV(id).status = _data(1)
                            s = ""
                            For j = 3 To 7
                                If _data(j) = 0 Then
                                    Call TimerTO_Start(CFS_FAZA.DIR_SIZE)
                                    Call SyraVik_StreamDriveCommand(mesSyraVikStream.FileSize, id)
                                    Exit For
                                Else
                                    s &= ChrW(_data(j))
                                End If
                            Next
                            mDRV(id).extn &= s
                        End If
                    End If
                Case mesSyraVikStream.FileSize
                    If _data.Length < 4 Then
                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                        RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                    Else
                        If mDRV Is Nothing OrElse id > mDRV.Length - 1 Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DRIVE)
                        Else
                            mDRV(id).status = _data(1)
                            ' page_wr is the block size later used for file transfers. size
                            ' changes only on a full 8-byte frame; otherwise the previous value
                            ' stays.
                            mDRV(id).page_wr = ((CUShort(_data(3)) << 8) + _data(2))
                            If _data.Length = 8 Then
                                mDRV(id).size = (CLng(_data(7)) << 24) + (CLng(_data(6)) << 16) + (CLng(_data(5)) << 8) + _data(4)
                            End If
                            Call TimerTO_Start(CFS_FAZA.DIR_FREE)
                            Call SyraVik_StreamDriveCommand(mesSyraVikStream.FileFree, id)
                        End If
                    End If
                Case mesSyraVikStream.FileFree
                    If _data.Length < 8 Then
                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                        RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                    Else
                        If mDRV Is Nothing OrElse id > mDRV.Length - 1 Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DRIVE)
                        Else
                            mDRV(id).status = _data(1)
                            mDRV(id).files = ((CUShort(_data(3)) << 8) + _data(2))
                            ' files comes from bytes 2-3 and free from bytes 4-7, both
                            ' little-endian.
                            mDRV(id).free = (CLng(_data(7)) << 24) + (CLng(_data(6)) << 16) + (CLng(_data(5)) << 8) + _data(4)
                            Call TimerTO_Start(CFS_FAZA.DIR_QUOTE)
                            Call SyraVik_StreamDriveCommand(mesSyraVikStream.FileQuote, id)
                        End If
                    End If
                ' Last step of the chain: the drive record is complete, so the timeout is stopped
                ' and listeners are told to re-read that drive.
                Case mesSyraVikStream.FileQuote
                    'перечитать каталог
                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                    RaiseEvent eventFS_DriveUpdate(id)
                ' Each 8-byte frame is one directory entry appended to mDIR. A 1-byte frame whose
                ' drive id matches the listed disk ends the listing; other frames are ignored.
                Case mesSyraVikStream.FileDir
                    If _data.Length = 8 Then
                        Dim n As Integer
                        If mDIR Is Nothing Then
                            n = 0
                        Else
                            n = mDIR.Length
                        End If
                        ReDim Preserve mDIR(n)
                        ' The name is the 32-bit number in bytes 0-3 as eight hex digits, plus the
                        ' last four characters of the mask: bytes &H1A,0,0,0 with mask *.BIN give
                        ' 0000001A.BIN.
                        s = Hex((CLng(_data(3)) << 24) + (CLng(_data(2)) << 16) + (CLng(_data(1)) << 8) + _data(0))
                        s = Right("0000000" & s, 8) & Right(mEXTN.mask, 4)
                        mDIR(n).name = s
                        mDIR(n).size = (CLng(_data(7)) << 24) + (CLng(_data(6)) << 16) + (CLng(_data(5)) << 8) + _data(4)
                        ' Entries get sequential ids from mEXTN.files, which StartDriveDir resets
                        ' to zero.
                        mDIR(n).id = mEXTN.files
                        mEXTN.files += 1
                    ElseIf _data.Length = 1 AndAlso id = mEXTN.id_disk Then
                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                        RaiseEvent eventFS_DriveDir(mEXTN.id_disk, mEXTN.id_type)
                    Else
                        'ошибочная команда
                    End If
                ' Reply to an open, close or delete string. Byte 3 must echo the first mode
                ' character and byte 2 must be _OK; byte 1 is then the handle unless it equals
                ' _WARNING. A 4-byte reply answers the request itself, while an 8-byte one
                ' acknowledges a written block.
                Case mesSyraVikStream.FileOperation
                    If _data.Length = 4 OrElse _data.Length = 8 Then
                        If id <> mFILE.drive Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_OPERATION_DRIVE)
                            Exit Sub
                        End If
                        Dim mode As String = Mid(mFILE.mode, 1, 1)
                        If _data(3) <> AscW(mode) Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_OPERATION_MODE)
                            Exit Sub
                        End If
                        If _data(2) = modCAN._OK Then
                            If _data(1) = modCAN._WARNING Then
                                Call TimerTO_Stop(CFS_FAZA.WAIT)
                                RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_OPERATION_FILE)
                                Exit Sub
                            End If
                            ' The handle is stored for all later block, data and close frames.
                            mFILE.hndl = _data(1)
                            ' An 8-byte reply in write mode confirms the previous block, so the
                            ' offset is advanced by its length before the next block is chosen. In
                            ' any other mode it is reported as ERROR_ANSWER.
                            If _data.Length = 8 Then
                                Dim l As Integer
                                'если открытие на запись, то требуем первый блок
                                If mode = "w" Then
                                    'сначала увеличиваем позицию обмена, т.к. она уже имеет нуловое значение
                                    mFILE.offset += mFILE.block_len
' Shared by the first write block (reached with offset 0 from the w open reply) and each later
' one. The remaining byte count is clamped to page_wr: with size 100 and page_wr 64, the blocks
' are 64 then 36, and at offset 100 a zero-length header requests the CRC.
start_data:
                                    mFILE.block_pos = 0
                                    l = mFILE.size - mFILE.offset
                                    ' eventFS_DriveBlock fires before the block size is chosen, so
                                    ' listeners see the offset already advanced.
                                    RaiseEvent eventFS_DriveBlock(mFILE.drive)
                                    If l > mDRV(mFILE.drive).page_wr Then l = mDRV(mFILE.drive).page_wr
                                    If l > 0 Then
                                        mFILE.block_len = l
                                        Call TimerTO_Start(CFS_FAZA.BLOCK_WRITE)
                                        Call SyraVik_StreamDriveBlock(mFILE)
                                    Else
                                        mFILE.block_len = 0
                                        Call TimerTO_Start(CFS_FAZA.BLOCK_CRC, CBF_TO_DATA_READ)
                                        Call SyraVik_StreamDriveBlock(mFILE)
                                    End If
                                Else
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_ANSWER)
                                End If
                                Exit Sub
                            End If
                            ' 4-byte replies answer the open or close request itself, and the mode
                            ' chooses what follows.
                            If _data.Length = 4 Then
                                Select Case mode
                                    Case "r"
                                        'устанавливаем сначала, чтобы не затереть обмен запросом на данные
                                        mFILE.CRC = 0
                                        mFILE.msgs = 0
                                        mFILE.offset = 0
                                        mFILE.block_pos = 0
                                        ' block_len starts at page_wr and start_read shrinks it
                                        ' for the last block. A file of size 0 goes straight to
                                        ' the CRC request.
                                        mFILE.block_len = mDRV(mFILE.drive).page_wr
                                        mFILE.refresh = False
                                        GoTo start_read
                                    ' The whole local file is loaded into mARR before any block is
                                    ' sent. A length mismatch or any I/O exception ends the
                                    ' exchange with ERROR_PATH_READ. refresh marks that the
                                    ' directory is re-listed after the close.
                                    Case "w"
                                        Try
                                            mARR = My.Computer.FileSystem.ReadAllBytes(mFILE.path)
                                            mFILE.size = My.Computer.FileSystem.GetFileInfo(mFILE.path).Length
                                            If mFILE.size <> UBound(mARR) + 1 Then
                                                Call TimerTO_Stop(CFS_FAZA.WAIT)
                                                RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_PATH_READ)
                                                Exit Sub
                                            End If
                                            mFILE.CRC = 0
                                            mFILE.msgs = 0
                                            mFILE.offset = 0
                                            mFILE.refresh = True
                                        Catch ex As System.Exception
                                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_PATH_READ)
                                            Exit Sub
                                        End Try
                                        GoTo start_data ', т.е. выбираем макс. размер блока
                                    Case "s"

                                    ' A close reply counts only while the phase is FILE_CLOSE,
                                    ' which is set when the close is sent. After a write, the
                                    ' directory is re-listed with the last listing's disk, type
                                    ' and mask; StartDriveDir re-arms the timer, so only the other
                                    ' path stops it here.
                                    Case "c"
                                        If mFAZA <> CFS_FAZA.FILE_CLOSE Then Exit Sub
                                        If mFILE.refresh Then
                                            Call StartDriveDir(mEXTN.id_disk, mEXTN.id_type, mEXTN.mask)
                                        Else
                                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                                        End If
                                        RaiseEvent eventFS_DriveResult(CFS_ERROR.OK)
                                    ' A delete re-lists the directory with the last listing's
                                    ' parameters before reporting OK.
                                    Case "d"
                                        Call StartDriveDir(mEXTN.id_disk, mEXTN.id_type, mEXTN.mask)
                                        RaiseEvent eventFS_DriveResult(CFS_ERROR.OK)
                                End Select
                            Else 'при выборке файла как папки
                                Dim fmode As String = Mid(mFILE.mode, 1, 1)
                                Select Case fmode
                                    Case "a"

                                    Case "x"
                                        'выборка как папка
                                End Select
                            End If
                        Else
                            ' A byte 2 other than _OK reports that the device did not perform the
                            ' operation.
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_OPERATION_RESULT)
                        End If
                    Else
                        If _data.Length = 1 Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_ANSWER)
                        Else
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                        End If
                    End If
                ' Block acknowledgement: it must be 8 bytes for the current drive, with bytes 2-3
                ' equal to the pending block_len. Bytes 4-7 carry the block offset, or the CRC
                ' when the phase is BLOCK_CRC. What follows depends on the phase set when the
                ' block header was sent.
                Case mesSyraVikStream.FileBlock
                    If _data.Length <> 8 Then
                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                        If _data.Length = 1 Then
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_ANSWER)
                        Else
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_DLC)
                        End If
                    Else
                        If id <> mFILE.drive Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_OPERATION_DRIVE)
                            Exit Sub
                        End If
                        If BitConverter.ToUInt16(_data, 2) <> mFILE.block_len Then
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_BLOCK_LEN)
                            Exit Sub
                        End If
                        Dim offset As UInt32 = BitConverter.ToUInt32(_data, 4)
                        Dim mode As String = Mid(mFILE.mode, 1, 1)
                        Select Case mFAZA
                            ' Read: the header is confirmed, the timeout is re-armed, and the data
                            ' frames handled under FileData are awaited.
                            Case CFS_FAZA.BLOCK_READ
                                If mode <> "r" Then
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_FAZA)
                                    Exit Sub
                                End If
                                If offset <> mFILE.offset Then
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_BLOCK_OFFSET)
                                    Exit Sub
                                End If
                                Call TimerTO_Start(CFS_FAZA.BLOCK_READ)
                                RaiseEvent eventFS_DriveBlock(mFILE.drive)
                            ' Write: once the device confirms offset and length, the block's bytes
                            ' are streamed from mARR. The next block starts from the 8-byte
                            ' FileOperation reply, which advances the offset.
                            Case CFS_FAZA.BLOCK_WRITE
                                If mode <> "w" Then
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_FAZA)
                                    Exit Sub
                                End If
                                If offset <> mFILE.offset Then
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_BLOCK_OFFSET)
                                    Exit Sub
                                End If
                                Call SyraVik_StreamDriveDataSend(mFILE)
                                Call TimerTO_Start(CFS_FAZA.BLOCK_WRITE)
                                RaiseEvent eventFS_DriveBlock(mFILE.drive)
                            ' Final step in both directions: the CRC of mARR must match bytes 4-7,
                            ' then a close is sent and the phase becomes FILE_CLOSE so the c reply
                            ' is accepted. mode still holds the original mode character, so a
                            ' read's buffer is written to the local path only after the CRC
                            ' matched.
                            Case CFS_FAZA.BLOCK_CRC
                                mFILE.CRC = CalculateCRC32(mARR, 0, 0)
                                If offset <> mFILE.CRC Then
                                    Call TimerTO_Stop(CFS_FAZA.WAIT)
                                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_BLOCK_CRC)
                                    Exit Sub
                                End If
                                ' Setting the mode to c makes the close reply pass the echo check
                                ' on byte 3 in the FileOperation handler.
                                mFILE.mode = "c"
                                Call TimerTO_Start(CFS_FAZA.FILE_CLOSE)
                                Call SyraVik_StreamDriveString(mesSyraVikStream.FileOperation, Mid(mFILE.mode, 1, 1), mFILE.drive, mFILE.hndl)
                                If mode = "r" Then
                                    Try
                                        My.Computer.FileSystem.WriteAllBytes(mFILE.path, mARR, False)
                                    Catch ex As System.Exception
                                        Call TimerTO_Stop(CFS_FAZA.WAIT)
                                        RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_PATH_WRITE)
                                        Exit Sub
                                    End Try
                                End If
                            Case Else
                                Call TimerTO_Stop(CFS_FAZA.WAIT)
                                RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_FAZA)
                                Exit Sub
                        End Select
                    End If
                ' Data frames carry file bytes from byte 2 onward and are accepted only during
                ' BLOCK_READ; each one re-arms the short data timeout. The copy is bounds-checked
                ' against mARR before writing at offset plus block_pos.
                Case mesSyraVikStream.FileData
                    mFILE.msgs += 1
                    Select Case mFAZA
                        Case CFS_FAZA.BLOCK_READ
                            'чтение если меньше длины, то это последнее значение
                            Call TimerTO_Start(CFS_FAZA.BLOCK_READ, CBF_TO_DATA_READ)
                            Dim s_len As Integer = _data.Length() - 2
                            Dim s_loc As UInt32 = mFILE.offset + mFILE.block_pos
                            If s_len < 0 OrElse mARR Is Nothing OrElse CLng(s_loc) + s_len > mARR.Length Then
                                Call TimerTO_Stop(CFS_FAZA.WAIT)
                                RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_BLOCK_LEN)
                                Exit Sub
                            End If
                            Array.Copy(_data, 2, mARR, s_loc, s_len)
                            ' A block is complete once block_pos reaches block_len. With block_len
                            ' 64 and six payload bytes per frame, that happens on the eleventh
                            ' frame; until then the handler just waits.
                            mFILE.block_pos += s_len
                            If mFILE.block_pos >= mFILE.block_len Then
                                mFILE.offset += mFILE.block_len
                            Else
                                'ошибка длины чтения
                                Exit Sub
                            End If
' Requests the next block, or, when nothing remains, a zero-length header that asks for the CRC.
' The r open reply also jumps here with offset 0.
start_read:
                            Dim l As Integer = mFILE.size - mFILE.offset
                            If mFILE.block_len > l Then mFILE.block_len = l
                            If l > 0 Then
                                mFILE.block_pos = 0
                                Call TimerTO_Start(CFS_FAZA.BLOCK_READ, CBF_TO_DATA_READ)
                                Call SyraVik_StreamDriveBlock(mFILE)
                            Else
                                mFILE.block_len = 0
                                Call TimerTO_Start(CFS_FAZA.BLOCK_CRC, CBF_TO_DATA_READ)
                                Call SyraVik_StreamDriveBlock(mFILE)
                            End If
                        ' Data outside a block read is a phase error.
                        Case Else
                            Call TimerTO_Stop(CFS_FAZA.WAIT)
                            RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_FAZA)
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets the phase through TimerTO_Stop and replaces any pending timer with a one-shot one:
    ''' period 0 means it fires once, after _to milliseconds. Handlers check mFAZA, so arming the
    ''' timer also selects which reply is expected next.
    ''' </summary>
    Private Sub TimerTO_Start(faza As CFS_FAZA, Optional _to As Integer = CBF_TO_DEFAULT)
        Call TimerTO_Stop(faza)
        Dim tdispose As New System.Threading.TimerCallback(AddressOf OnTimerTO)
        mTimerTO = New System.Threading.Timer(tdispose, Nothing, _to, 0)
    End Sub
    ''' <summary>
    ''' Stopping with the default WAIT returns to idle and clears mTOn. TimerTO_Start passes another
    ''' phase, which becomes current. Dispose errors are ignored.
    ''' </summary>
    Private Sub TimerTO_Stop(Optional faza As CFS_FAZA = CFS_FAZA.WAIT)
        If faza = CFS_FAZA.WAIT Then mTOn = 0
        mFAZA = faza
        Try
            If Not mTimerTO Is Nothing Then
                mTimerTO.Dispose()
                mTimerTO = Nothing
            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread when the timeout expires and reports the waiting phase as a TO_
    ''' error. Phases without their own case, such as DIR_SIZE, BLOCK_CRC or FILE_OPEN_R, report
    ''' ERROR_UNKNOWN. The phase then falls back to WAIT, so the FileBlock and FileData handlers
    ''' reject replies that arrive late.
    ''' </summary>
    Private Sub OnTimerTO(State As Object)
        If bDispose Then
            TimerTO_Stop()
            Exit Sub
        End If
        Try
            Select Case mFAZA
                Case CFS_FAZA.WAIT
                    mTOn = 0
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.OK)
                Case CFS_FAZA.DIR_DISKS
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_DIR_DISKS)
                Case CFS_FAZA.DIR_TYPES
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_DIR_TYPES)
                Case CFS_FAZA.DIR_FILES
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_DIR_FILES)
                Case CFS_FAZA.FILE_CLOSE
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_FILE_OPEN)
                Case CFS_FAZA.FILE_DELETE
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_FILE_DELETE)
                Case CFS_FAZA.FILE_RENAME
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_FILE_RENAME)
                Case CFS_FAZA.FILE_FLUSH
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_FILE_FLUSH)
                Case CFS_FAZA.BLOCK_READ
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_BLOCK_READ)
                Case CFS_FAZA.BLOCK_WRITE
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.TO_BLOCK_WRITE)
                Case Else
                    RaiseEvent eventFS_DriveResult(CFS_ERROR.ERROR_UNKNOWN)
            End Select
            mFAZA = CFS_FAZA.WAIT
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Starts the drive-info chain, whose reply is handled under FileDrive. Passing &amp;HFF sends
    ''' the request without a drive byte.
    ''' </summary>
    Friend Sub StartDriveList(_drv As Byte)
        Call TimerTO_Start(CFS_FAZA.DIR_DISKS)
        Call SyraVik_StreamDriveCommand(mesSyraVikStream.FileDrive, _drv)
    End Sub
    ''' <summary>
    ''' Clears the previous listing and keeps disk, type and mask in mEXTN, so a later write-close
    ''' or delete can repeat the same listing.
    ''' </summary>
    Friend Sub StartDriveDir(_disk As Byte, _type As Integer, _mask As String)
        mDIR = Nothing
        mEXTN.id_disk = _disk
        mEXTN.id_type = _type
        mEXTN.mask = _mask
        mEXTN.files = 0
        Call TimerTO_Start(CFS_FAZA.DIR_FILES)
        Call SyraVik_StreamDriveString(mesSyraVikStream.FileDir, _mask, _disk)
    End Sub
    ''' <summary>
    ''' mARR is sized to the expected file size before the open is sent, because data frames are
    ''' copied straight into it. The request string is the first mode character, a comma and the
    ''' name.
    ''' </summary>
    Friend Sub StartFileRead(file As CFS_FILE)
        mFILE = file
        ReDim mARR(file.size - 1)
        Call TimerTO_Start(CFS_FAZA.FILE_OPEN_R)
        Call SyraVik_StreamDriveString(mesSyraVikStream.FileOperation, Mid(file.mode, 1, 1) & "," & file.name, file.drive)
    End Sub
    ''' <summary>
    ''' The local file is read into mARR only when the open reply arrives.
    ''' </summary>
    Friend Sub StartFileWrite(file As CFS_FILE)
        mFILE = file
        Call TimerTO_Start(CFS_FAZA.FILE_OPEN_W)
        Call SyraVik_StreamDriveString(mesSyraVikStream.FileOperation, Mid(file.mode, 1, 1) & "," & file.name, file.drive)
    End Sub
    ''' <summary>
    ''' Sends the same string format as an open; the first mode character echoed in the reply
    ''' decides the follow-up.
    ''' </summary>
    Friend Sub StartFileDelete(file As CFS_FILE)
        mFILE = file
        Call TimerTO_Start(CFS_FAZA.FILE_DELETE)
        Call SyraVik_StreamDriveString(mesSyraVikStream.FileOperation, Mid(file.mode, 1, 1) & "," & file.name, file.drive)
    End Sub
    ''' <summary>
    ''' Single-frame command: drive &amp;HFF (the default) sends no payload, and any other value is
    ''' the only data byte. The command code is shifted left by 8 before g_mesw_dist_me builds the
    ''' id.
    ''' </summary>
    Private Sub SyraVik_StreamDriveCommand(_comm As mesSyraVikStream, Optional _drv As Byte = &HFF)
        Dim res(7) As Byte
        Dim msg_dlc As Byte
        If _drv = &HFF Then
            res(0) = 0
            msg_dlc = 0
        Else
            res(0) = _drv
            msg_dlc = 1
        End If
        hwCAN.SendCanMsg(mCAN, g_mesw_dist_me(CInt(_comm) << 8, mNND), 128, msg_dlc, res)
    End Sub
    ''' <summary>
    ''' Splits the NUL-terminated string into frames: byte 0 drive, byte 1 handle, byte 2 the
    ''' chunk's position in the string, and bytes 3-7 up to five characters. r,ABCD plus NUL gives a
    ''' frame at position 0 with r,ABC (8 bytes) and one at position 5 with D and NUL (5 bytes). A
    ''' zero character ends the send early.
    ''' </summary>
    Private Sub SyraVik_StreamDriveString(_comm As mesSyraVikStream, _str As String, _drv As Byte, Optional _hndl As Byte = 0)
        Dim byte_pos As Byte = 0
        Dim byte_len As Byte
        Dim msg_dlc As Byte
        Dim res(7) As Byte
        _str = _str & ChrW(0)

        byte_len = _str.Length
        res(0) = _drv
        res(1) = _hndl
        Do While byte_len > 0
            res(2) = byte_pos
            msg_dlc = 3
            For n As Byte = 3 To 7
                byte_len -= 1
                byte_pos += 1
                msg_dlc += 1
                res(n) = AscW(Mid(_str, byte_pos, 1))
                If byte_len = 0 Then Exit For
                If res(n) = 0 Then byte_len = 0 : Exit For
            Next
            Call hwCAN.SendCanMsg(mCAN, g_mesw_dist_me(CInt(_comm) << 8, mNND), 128, msg_dlc, res)
        Loop
    End Sub
    ''' <summary>
    ''' Block header with drive, handle and block length from byte 2. A zero or &amp;HFFFF length
    ''' goes out as a 4-byte frame without offset, which is how the CRC request is made; otherwise
    ''' the offset follows from byte 4 in an 8-byte frame.
    ''' </summary>
    Private Sub SyraVik_StreamDriveBlock(_file As CFS_FILE)
        Dim res(7) As Byte
        Dim msg_dlc As Byte
        res(0) = _file.drive
        res(1) = _file.hndl
        BitConverter.GetBytes(_file.block_len).CopyTo(res, 2)
        If _file.block_len = 0 OrElse _file.block_len = &HFFFF Then
            msg_dlc = 4
        Else
            BitConverter.GetBytes(_file.offset).CopyTo(res, 4)
            msg_dlc = 8
        End If
        Call hwCAN.SendCanMsg(mCAN, g_mesw_dist_me(CInt(mesSyraVikStream.FileBlock) << 8, mNND), 128, msg_dlc, res)
    End Sub
    ''' <summary>
    ''' Streams block_len bytes of mARR, starting at offset, in frames of up to six data bytes after
    ''' drive and handle. A 64-byte block goes out as ten 8-byte frames and one 6-byte frame.
    ''' </summary>
    Private Sub SyraVik_StreamDriveDataSend(_file As CFS_FILE)
        Dim len As UInt16 = _file.block_len
        Dim offs As UInt32 = _file.offset
        Dim res(7) As Byte
        Dim msg_dlc As Byte
        res(0) = _file.drive
        res(1) = _file.hndl
        Do While len > 0
            msg_dlc = 2
            For n As Byte = 2 To 7
                res(n) = mARR(offs)
                msg_dlc += 1
                offs += 1
                len -= 1
                If len = 0 Then Exit For
            Next
            Call hwCAN.SendCanMsg(mCAN, g_mesw_dist_me(CInt(mesSyraVikStream.FileData) << 8, mNND), 128, msg_dlc, res)
        Loop
    End Sub
    ''' <summary>
    ''' Highest drive index, not a count: one stored slot gives 0 and none gives -1.
    ''' </summary>
    Public ReadOnly Property drives() As Integer
        Get
            If mDRV Is Nothing Then
                Return -1
            Else
                Return UBound(mDRV)
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(n As Integer) As CFS_DRIVE
        Get
            Return mDRV(n)
        End Get
    End Property
    ''' <summary>
    ''' Entries of the most recent listing, in arrival order; StartDriveDir clears them.
    ''' </summary>
    Public ReadOnly Property DIR(n As Integer) As CFS_DIR
        Get
            Return mDIR(n)
        End Get
    End Property
    Public ReadOnly Property EXTN() As CFS_EXTN
        Get
            Return mEXTN
        End Get
    End Property
    Public ReadOnly Property FILE() As CFS_FILE
        Get
            Return mFILE
        End Get
    End Property
    Public ReadOnly Property FAZA() As CFS_FAZA
        Get
            Return mFAZA
        End Get
    End Property
    Public ReadOnly Property CAN() As Byte
        Get
            Return mCAN
        End Get
    End Property
    Public ReadOnly Property NND() As Byte
        Get
            Return mNND
        End Get
    End Property
    ''' <summary>
    ''' Drive records indexed by the drive id taken from the low nibble of reply byte 0.
    ''' </summary>
    Private mDRV() As CFS_DRIVE = Nothing
    Private mDIR() As CFS_DIR = Nothing
    ''' <summary>
    ''' Parameters and entry counter of the last listing, reused to repeat it.
    ''' </summary>
    Private mEXTN As CFS_EXTN
    ''' <summary>
    ''' Descriptor of the transfer in progress: the Start methods replace it, and the reply handlers
    ''' update its handle, offset and block fields.
    ''' </summary>
    Private mFILE As CFS_FILE
    ''' <summary>
    ''' Current phase: reply handlers compare against it and OnTimerTO reports it.
    ''' </summary>
    Private mFAZA As CFS_FAZA
    ''' <summary>
    ''' Whole-file buffer, filled by data frames on a read and written to disk after the CRC
    ''' matches, or loaded from disk on a write and sent block by block. The final CRC is computed
    ''' over it.
    ''' </summary>
    Private mARR() As Byte
    Private mDisposed As Boolean = False
    Private mTimerTO As System.Threading.Timer
    Private mTOn As Integer = 0

End Class
