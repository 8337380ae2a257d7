' Sends a byte array to one node over a CAN channel, step by step on a timer. The constructor
' claims the node through its isBooting flag and subscribes to bus events. StartBooting can first
' ask the node to restart and wait for it to report in; ContinueBooting then sends a header and
' starts the phase timer. Each TimerFAZA tick runs one step of exxFaza: announce the start,
' request a page, stream it in data frames, and move on once evCAN_MessBoot accepts the reply,
' until every byte is sent and the session is finished and closed. TimerTO guards each wait, and
' any error stored in exxError steers the next tick into the stop and teardown path, which
' unsubscribes, disposes the timers, reports the result and releases the node.
Imports System.Timers
Imports System.ComponentModel

Public Class clsBoot
    ''' <summary>
    ''' When set before StartBooting, the node is first asked to restart, and the transfer begins
    ''' only after it reports in.
    ''' </summary>
    Private exxRestart As Boolean = False
    ''' <summary>
    ''' True from an accepted page request until the disconnect or stop frame; while set, finalizing
    ''' first sends the stop command.
    ''' </summary>
    Private exxConnect As Boolean = False

    ''' <summary>
    ''' Own node number, used as the source in the boot IDs and as the destination filter for
    ''' replies.
    ''' </summary>
    Private exxNND_me As Byte = _ME
    Private exxNND As Byte
    Private exxCAN As Byte
    Private exxArr() As Byte
    Private exxOffset As Integer
    Private exxPage As Integer
    ''' <summary>
    ''' Length of the data array; the transfer ends when exxByte reaches it.
    ''' </summary>
    Private exxAllBytes As Integer
    ''' <summary>
    ''' Index of the next byte of exxArr to send; that byte's bus address is exxOffset + exxByte.
    ''' </summary>
    Private exxByte As Integer = 0
    ''' <summary>
    ''' Current step of the state machine, read and written by the phase timer, the timeout timer
    ''' and the reply handlers.
    ''' </summary>
    Private exxFaza As enumBootFaza = enumBootFaza._Nothing
    ''' <summary>
    ''' Any value other than _Nothing ends the transfer on the next phase tick and is reported in
    ''' the final result.
    ''' </summary>
    Private exxError As enumBootError = enumBootError._Nothing
    Private exxWarning As enumBootWarning = enumBootWarning._Nothing

    ''' <summary>
    ''' Timeouts in milliseconds, loaded into TimerTO when a wait phase begins.
    ''' </summary>
    Private exxTO_Restart As Integer = 3000
    Private exxTO_Connect As Integer = 5000
    Private exxTO_Answer As Integer = 5000
    Private exxTO_Finish As Integer = 9999

    Private exxTimeStart As Double
    ''' <summary>
    ''' Phase timer interval in milliseconds; each step of the state machine runs on its own tick.
    ''' </summary>
    Private exxTick As Integer = 1

    Private WithEvents TimerTO As New System.Timers.Timer
    Private WithEvents TimerFAZA As New System.Timers.Timer

    ''' <summary>
    ''' When true, a whole page is sent within one tick; when false, one frame per tick, so the page
    ''' spans several ticks.
    ''' </summary>
    Private exxPriority As Boolean = True

    ''' <summary>
    ''' Bus IDs for command frames and for data frames, built in StartBooting.
    ''' </summary>
    Private exxID_BootComm As Integer
    Private exxID_BootBuff As Integer
    ''' <summary>
    ''' One 8-byte frame buffer that every send in this class reuses, so each message overwrites the
    ''' previous contents.
    ''' </summary>
    Private exxData(7) As Byte
    Private exxCommand As enumBootCommand
    Private exxTarget As enumBootTarget
    ''' <summary>
    ''' An address range that is not transmitted; SkipLen is used up when the range is jumped over,
    ''' so the skip happens once.
    ''' </summary>
    Private exxSkipOffset As Integer = 0
    Private exxSkipLen As Integer = 0

    Private exxCompatibleHardware As Boolean = True
    Private exxCompatibleSoftware As Boolean = True

    Private exxMethod As enumBootMethod = enumBootMethod._Nothing

    ''' <summary>
    ''' Claims the node under the arrCAN lock; if it is already booting, a busy message is raised
    ''' and the constructor returns before any field is set or handler attached.
    ''' </summary>
    Sub New(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _arr() As Byte, ByVal _offset As Integer, ByVal _page As Integer, ByVal _command As enumBootCommand, Optional ByVal _target As enumBootTarget = enumBootTarget._Buff)
        SyncLock arrCAN
            If arrCAN(_can).arrNND(_nnd).isBooting Then
                Raise_evBoot_Message(_can, _nnd, BOOT_MESSAGE_NND_BUSY)
                Finalize()
                Exit Sub
            Else
                arrCAN(_can).arrNND(_nnd).isBooting = True
            End If
        End SyncLock

        exxCAN = _can
        exxNND = _nnd
        exxArr = _arr
        exxOffset = _offset
        exxPage = _page
        exxCommand = _command
        exxTarget = _target
        ' Example: an array with UBound 299 gives 300 bytes to send.
        exxAllBytes = UBound(_arr) + 1

        AddHandler hwCAN.eventCANhardware, AddressOf evCAN_Hardware
        AddHandler evCAN.evSyraVik_Alarm, AddressOf Chip_Alarm
        AddHandler evCAN.evDispose, AddressOf AbortProcess
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        AddHandler evCAN.evSyraVik_MessBoot, AddressOf evCAN_MessBoot
        AddHandler TimerFAZA.Elapsed, AddressOf TimerFAZA_Elapsed
        exxFaza = enumBootFaza._Nothing

        ' Both timers raise Elapsed through frmMain, so their handlers are marshalled onto that
        ' object's thread.
        TimerFAZA.SynchronizingObject = frmMain
        TimerTO.SynchronizingObject = frmMain
    End Sub

    ''' <summary>
    ''' Records the start time for the final duration report and builds both IDs, then returns text
    ''' for the first step. With Restart set, a restart request goes out and TimerTO waits while
    ''' evCAN_MessInfo watches for the node to report in; the phase timer stays off until then.
    ''' </summary>
    Function StartBooting() As String
        exxTimeStart = Microsoft.VisualBasic.DateAndTime.Timer

        exxID_BootComm = g_id_obj(&H400000, exxNND, exxNND_me, _OK)
        exxID_BootBuff = g_id_obj(&H600000, exxNND, exxNND_me, _OK)

        If exxRestart Then
            Dim _id As Integer = (set_ID(&H3FE000, exxNND_me, 255))
            Dim _data(7) As Byte
            _data(0) = exxNND
            hwCAN.SendCanMsg(exxCAN, _id, 128, 1, _data)

            exxFaza = enumBootFaza._Restart
            TimerTO.Interval = exxTO_Restart
            TimerTO.Enabled = True
            Return BOOT_MESSAGE_NND_RESTART
        Else
            ContinueBooting()
            Return BOOT_MESSAGE_NND_BOOTING
        End If
    End Function

    ''' <summary>
    ''' Sends the header, sets the first phase and starts the phase timer; called from StartBooting
    ''' directly or, after a restart, from evCAN_MessInfo.
    ''' </summary>
    Private Sub ContinueBooting()
        If exxArr IsNot Nothing AndAlso exxPage > 0 AndAlso exxTarget < enumBootTarget._Other Then
            Dim _all As Integer
            ' The header carries command byte 8, the target, the end address high byte first and
            ' the page size. Example: 300 bytes at offset 4096 give _all 4396, sent as 00 00 11
            ' 2C.
            _all = exxArr.Length + exxOffset
            exxData(0) = 8
            exxData(1) = exxTarget
            exxData(2) = (_all >> 24) And 255
            exxData(3) = (_all >> 16) And 255
            exxData(4) = (_all >> 8) And 255
            exxData(5) = (_all) And 255
            exxData(6) = modMCS51.HByte(exxPage)
            exxData(7) = modMCS51.Lbyte(exxPage)

            hwCAN.SendCanMsg(exxCAN, exxID_BootComm, 128, 8, exxData)
        End If

        ' Only the group bits of the command are compared; upload and download start the transfer,
        ' and for other commands the phase is left as it was.
        Select Case (exxCommand And (exxCommand And enumBootCommand._Group))
            Case enumBootCommand._Upload, enumBootCommand._Download
                exxFaza = enumBootFaza._SendPrepare
        End Select

        ' The restart timeout is no longer needed; with AutoReset off, each later timeout fires
        ' once per arming.
        TimerTO.Enabled = False
        TimerTO.AutoReset = False
        TimerFAZA.Interval = exxTick
        TimerFAZA.Enabled = True

        Raise_evBoot_Message(exxCAN, exxNND, BOOT_MESSAGE_NND_BOOTING)
    End Sub

    ''' <summary>
    ''' Raised by evCAN.evDispose; the next phase tick treats _Abort like _Finish, and a torn-down
    ''' instance stays _Disposed.
    ''' </summary>
    Sub AbortProcess()
        If Not exxFaza = enumBootFaza._Disposed Then exxFaza = enumBootFaza._Abort
    End Sub

    ''' <summary>
    ''' Resets the byte counter and reports the total size to listeners before the first request.
    ''' </summary>
    Private Sub BOOT_SendPrepare()
        exxByte = 0
        Raise_evBoot_Start(exxCAN, exxNND, exxAllBytes)
    End Sub

    ''' <summary>
    ''' pageByte counts the bytes left in the current page; buffByte is the position inside the
    ''' node's page buffer, sent as the first two bytes of each data frame.
    ''' </summary>
    Private pageByte As Integer
    Private buffByte As Integer

    ''' <summary>
    ''' Asks the node to take the next page: jumps over the skip range if the current address lies
    ''' in it, sizes the page, then sends the command, target, start address and page size.
    ''' </summary>
    Private Sub BOOT_SendRequest()
        ' Example: SkipOffset 256, SkipLen 16, offset 0 and exxByte 256 move exxByte to 272 and
        ' SkipLen to 0.
        If exxSkipLen > 0 AndAlso exxSkipOffset <= exxOffset + exxByte AndAlso exxSkipOffset + exxSkipLen > exxOffset + exxByte Then
            While exxSkipLen
                exxSkipLen -= 1
                exxByte += 1
                If exxAllBytes <= exxByte Then
                    exxFaza = enumBootFaza._Finish
                    Exit Sub
                End If
            End While
        End If

        pageByte = exxPage
        ' A page size of 0 means the whole remainder; otherwise the last page is cut to what
        ' remains. Example: page 128, 300 bytes and exxByte 256 give pageByte 44.
        If pageByte = 0 Then pageByte = exxAllBytes - exxByte Else If pageByte > exxAllBytes - exxByte Then pageByte = exxAllBytes - exxByte
        ' The page size must stay below 32768; the recorded error takes effect on the next phase
        ' tick.
        If pageByte >= 32768 Then exxError = enumBootError._PageSize : Exit Sub

        buffByte = 0

        exxData(0) = exxCommand
        exxData(1) = exxTarget
        exxData(2) = ((exxOffset + exxByte) >> 24) And &HFF
        exxData(3) = ((exxOffset + exxByte) >> 16) And &HFF
        exxData(4) = ((exxOffset + exxByte) >> 8) And &HFF
        exxData(5) = (exxOffset + exxByte) And &HFF
        exxData(6) = modMCS51.HByte(pageByte)
        exxData(7) = modMCS51.Lbyte(pageByte)

        hwCAN.SendCanMsg(exxCAN, exxID_BootComm, 128, 8, exxData)
    End Sub

    ''' <summary>
    ''' Streams the current page as frames holding two position bytes plus up to six data bytes,
    ''' moving exxByte, buffByte and pageByte together. Example: a 44-byte page goes out as seven
    ''' full frames and one frame of length 4 that carries 2 bytes.
    ''' </summary>
    Private Sub BOOT_SendPage()
        Dim _cnt As Integer

        While (pageByte)
            exxData(0) = modMCS51.HByte(buffByte)
            exxData(1) = modMCS51.Lbyte(buffByte)
            _cnt = 2
            Do
                ' Reaching the skip range ends the page early: a frame already holding data is
                ' still sent, an empty one is dropped without a progress event, and the next
                ' request jumps over the range.
                If exxSkipLen > 0 AndAlso exxSkipOffset <= exxOffset + exxByte AndAlso exxSkipOffset + exxSkipLen > exxOffset + exxByte Then
                    pageByte = 0
                    If Not _cnt = 2 Then Exit Do
                    Exit Sub
                End If

                exxData(_cnt) = exxArr(exxByte)
                _cnt += 1
                exxByte += 1
                buffByte += 1
                pageByte -= 1
            Loop While pageByte AndAlso _cnt < 8

            hwCAN.SendCanMsg(exxCAN, exxID_BootBuff, 128, _cnt, exxData)
            ' With Priority off, one frame is sent per call; the phase handler sees pageByte above
            ' zero and calls again on the next tick.
            If Not exxPriority Then Exit While
        End While

        Raise_evBoot_Progress(exxCAN, exxNND, exxByte)
    End Sub

    ''' <summary>
    ''' Only the direct-flash method is handled, sending the execute command for the target; any
    ''' other method records an error, so the next tick finalizes instead of waiting.
    ''' </summary>
    Private Sub BOOT_Finish()
        Select Case exxMethod
            Case enumBootMethod._DirectFlash
                exxData(0) = enumBootCommand._DirectFlash Or enumBootCommand._Execute
                exxData(1) = exxTarget
            Case Else
                exxError = enumBootError._ErrorMethod
                Exit Sub
        End Select

        hwCAN.SendCanMsg(exxCAN, exxID_BootComm, 128, 2, exxData)
        Raise_evBoot_Message(exxCAN, exxNND, BOOT_MESSAGE_NND_FINISH)
    End Sub

    ''' <summary>
    ''' Runs one step of the state machine per tick. Send phases act and then switch to a wait phase
    ''' guarded by TimerTO, and the reply handlers move wait phases on; _Finalize falls through to
    ''' the teardown below, while wait and unknown phases just return.
    ''' </summary>
    Private Sub TimerFAZA_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Any recorded error wins over the current phase, except a pending stop command, and
        ' stops the timeout, so errors raised from reply handlers or helpers take effect on
        ' the next tick.
        If Not exxError = enumBootError._Nothing AndAlso Not exxFaza = enumBootFaza._TimeOut Then exxFaza = enumBootFaza._Finalize : TimerTO.Stop()

        Select Case exxFaza
            Case enumBootFaza._SendPrepare
                BOOT_SendPrepare()
                exxFaza = enumBootFaza._SendRequest
                Exit Sub
            Case enumBootFaza._SendRequest
                BOOT_SendRequest()
                TimerTO.Interval = exxTO_Connect
                TimerTO.Enabled = True
                exxFaza = enumBootFaza._SendWaitAnswer
                Exit Sub
            Case enumBootFaza._SendPage
                BOOT_SendPage()
                ' A page that is still partly unsent keeps this phase for the next tick.
                If pageByte > 0 Then Exit Sub
                TimerTO.Interval = exxTO_Answer
                TimerTO.Enabled = True
                exxFaza = enumBootFaza._SendWaitResult
                Exit Sub
            Case enumBootFaza._SendResultOK
                ' If bytes remain, the next page is requested; otherwise the finish step follows.
                If exxAllBytes > exxByte Then
                    exxFaza = enumBootFaza._SendRequest
                Else
                    exxFaza = enumBootFaza._Finish
                End If
                Exit Sub
            Case enumBootFaza._Finish, enumBootFaza._Abort
                ' Without a boot method, no execute command is sent and the session is closed
                ' directly.
                If exxMethod = enumBootMethod._Nothing Then
                    exxFaza = enumBootFaza._Disconnect
                Else
                    BOOT_Finish()
                    TimerTO.Interval = exxTO_Finish
                    TimerTO.Enabled = True
                    exxFaza = enumBootFaza._FinishWait
                End If
                Exit Sub
            Case enumBootFaza._Disconnect
                ' A one-byte _Nothing command closes the session with the node.
                exxData(0) = enumBootCommand._Nothing
                hwCAN.SendCanMsg(exxCAN, exxID_BootComm, 128, 1, exxData)

                exxFaza = enumBootFaza._Finalize
                exxConnect = False
                Exit Sub
            Case enumBootFaza._TimeOut
                ' A one-byte stop command tells the node to drop the transfer before teardown.
                exxData(0) = enumBootCommand._Stop
                hwCAN.SendCanMsg(exxCAN, exxID_BootComm, 128, 1, exxData)

                exxFaza = enumBootFaza._Finalize
                exxConnect = False
                Exit Sub
            Case enumBootFaza._Finalize
            Case Else
                Exit Sub
        End Select

        ' While still connected, the stop command is sent first; the teardown below runs on a
        ' later tick.
        If exxConnect AndAlso exxFaza = enumBootFaza._Finalize Then exxFaza = enumBootFaza._TimeOut : Exit Sub

        ' Detaches every handler attached in the constructor and disposes both timers, so no
        ' further ticks or replies reach this instance.
        RemoveHandler hwCAN.eventCANhardware, AddressOf evCAN_Hardware
        RemoveHandler evCAN.evSyraVik_Alarm, AddressOf Chip_Alarm
        RemoveHandler evCAN.evDispose, AddressOf AbortProcess
        RemoveHandler evCAN.evSyraVik_MessInfo, AddressOf evCAN_MessInfo
        RemoveHandler evCAN.evSyraVik_MessBoot, AddressOf evCAN_MessBoot
        RemoveHandler TimerFAZA.Elapsed, AddressOf TimerFAZA_Elapsed
        TimerFAZA.Enabled = False
        TimerFAZA.Dispose()

        TimerTO.Dispose()

        If exxError = enumBootError._Nothing Then
            ' Elapsed seconds are cut to two decimals: 12.3456 becomes Int(1234.56)/100 = 12.34.
            Raise_evBoot_Finish(exxCAN, exxNND, BOOT_MESSAGE_RESULT_OK & Int(CDbl(CStr(Microsoft.VisualBasic.DateAndTime.Timer - exxTimeStart)) * 100) / 100 & " sec")
            If exxTarget = enumBootTarget._BootInit Then
                ' For a _BootInit target, the first array byte is reported in hex with the
                ' new-node message.
                Raise_evBoot_Message(exxCAN, exxNND, BOOT_MESSAGE_NND_NEW & modMCS51.byteHEX(exxArr(0)))
            End If
        Else
            Raise_evBoot_Finish(exxCAN, exxNND, BOOT_MESSAGE_RESULT_BAD & exxError.ToString)
        End If
        exxFaza = enumBootFaza._Disposed
        ' Releases the node claimed in the constructor so another instance can boot it.
        arrCAN(exxCAN).arrNND(exxNND).isBooting = False
        Finalize()
    End Sub

    ''' <summary>
    ''' Fires when a wait gets no reply in time and records which wait timed out. A restart wait has
    ''' no open session, so it finalizes and starts the phase timer, which was still off; the other
    ''' waits pass through _TimeOut so that a stop command is sent first.
    ''' </summary>
    Private Sub TimerTO_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerTO.Elapsed
        TimerTO.Enabled = False
        TimerTO.Stop()
        Select Case exxFaza
            Case enumBootFaza._Restart
                exxError = enumBootError._TimeOutRestart
                exxFaza = enumBootFaza._Finalize
                TimerFAZA.Interval = exxTick
                TimerFAZA.Enabled = True
            Case enumBootFaza._SendWaitAnswer
                exxError = enumBootError._TimeOutConnect
                exxFaza = enumBootFaza._TimeOut
            Case enumBootFaza._SendWaitResult
                exxError = enumBootError._TimeOutAnswer
                exxFaza = enumBootFaza._TimeOut
            Case enumBootFaza._FinishWait
                exxError = enumBootError._TimeOutFinish
                exxFaza = enumBootFaza._TimeOut
            Case Else
                ' Outside a wait phase only the error is stored; the next phase tick turns it into
                ' _Finalize.
                exxError = enumBootError._TimeOutError
        End Select
    End Sub

    Private Sub evCAN_Hardware(ByVal _handle As Byte, ByVal _event As Integer)
        If _handle = exxCAN Then
            Select Case _event
                Case modHwCAN.enumHandleEvent.evCrash
            End Select
        End If
    End Sub

    Private Sub Chip_Alarm(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _alarm() As Byte)
        If Not _nnd = exxNND Then Exit Sub
        If Not _can = exxCAN Then Exit Sub
        Select Case _alarm(0)
            Case 255
        End Select
    End Sub

    ''' <summary>
    ''' Acts only on the report ID &amp;H10002000 during the restart wait: it sends a one-byte
    ''' _WARNING frame addressed with the find_CRIS value for the own node, cancels the restart
    ''' timeout and starts the transfer.
    ''' </summary>
    Private Sub evCAN_MessInfo(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _id As Integer, ByRef _data() As Byte)
        If Not _nnd = exxNND Then Exit Sub
        If Not _can = exxCAN Then Exit Sub

        Select Case _id
            Case &H10000000
            Case &H10002000
                If exxFaza = enumBootFaza._Restart Then
                    Dim _crisMe As Byte
                    Dim _idBoot As Integer
                    Dim _dataBoot(7) As Byte

                    _crisMe = find_CRIS(exxNND_me)
                    _idBoot = g_id_obj(&H400000, exxNND, exxNND_me, _crisMe)
                    _dataBoot(0) = _WARNING
                    hwCAN.SendCanMsg(exxCAN, _idBoot, 128, 1, _dataBoot)

                    TimerTO.Enabled = False
                    TimerTO.Stop()
                    ContinueBooting()
                End If
            Case &H1000C000
            Case &H10014000
        End Select
    End Sub

    ''' <summary>
    ''' Handles replies from the booted node to the own node. The status flags in _data(0) are
    ''' tested in order: extend (16), error (32), erase (64), then OK (128), and each later test
    ''' applies only when the earlier flags are clear.
    ''' </summary>
    Private Sub evCAN_MessBoot(ByVal _can As Byte, ByVal _nnd_source As Byte, ByVal _nnd_targ As Byte, ByVal _mess As Integer, ByRef _data() As Byte)
        If Not _can = exxCAN Then Exit Sub
        If Not _nnd_source = exxNND Then Exit Sub
        If Not _nnd_targ = exxNND_me Then Exit Sub

        Select Case _mess
            Case &H400000
                If (_data(0) And 16) Then 'Extend
                    ' An extended reply whose low nibble is 8, the same command byte as the header
                    ' frame from ContinueBooting, is accepted without effect; other extended
                    ' replies record an ignore error.
                    If (_data(0) And &HF) = 8 Then
                    Else
                        If (_data(0) And 32) Then 'Error
                            exxError = enumBootError._BootAnswerIgnoreError
                        Else
                            exxError = enumBootError._BootAnswerIgnore
                        End If
                    End If
                    Exit Sub
                End If

                If (_data(0) And 32) Then 'Error
                    exxError = enumBootError._BootAnswerError
                    Exit Sub
                End If

                If (_data(0) And 64) Then 'Erase
                    exxError = enumBootError._BootAnswerBusy
                    Exit Sub
                End If

                If (_data(0) And 128) Then 'OK
                    Select Case exxFaza
                        Case enumBootFaza._TimeOut
                        Case enumBootFaza._SendWaitAnswer
                            TimerTO.Enabled = False
                            TimerTO.Stop()
                            ' The whole status byte, flag bits included, must equal the command
                            ' byte sent in the request; only then is the session open and page
                            ' sending begins.
                            If Not _data(0) = exxCommand Then
                                exxError = enumBootError._ReturnCodeCommand
                                Exit Sub
                            Else
                                exxConnect = True
                                exxFaza = enumBootFaza._SendPage
                            End If
                        Case enumBootFaza._SendWaitResult
                            TimerTO.Enabled = False
                            TimerTO.Stop()
                            exxFaza = enumBootFaza._SendResultOK
                        Case enumBootFaza._FinishWait
                            TimerTO.Enabled = False
                            TimerTO.Stop()
                            exxFaza = enumBootFaza._Disconnect
                        ' An OK during disconnect only stops the timer.
                        Case enumBootFaza._Disconnect
                            TimerTO.Enabled = False
                            TimerTO.Stop()
                        Case Else
                            TimerTO.Enabled = False
                            TimerTO.Stop()
                            exxError = enumBootError._BadFaza
                    End Select
                    Exit Sub
                End If
                ' A reply without the OK bit while connected ends a wait phase as a failure; in
                ' any other phase it goes through the abort path.
                If exxConnect Then
                    exxConnect = False
                    Select Case exxFaza
                        Case enumBootFaza._SendWaitAnswer, enumBootFaza._SendWaitResult
                            exxError = enumBootError._BootAnswerError
                            exxFaza = enumBootFaza._Finalize
                        Case Else
                            exxFaza = enumBootFaza._Abort
                    End Select
                    Exit Sub
                End If
            Case &H600000
                Select Case exxFaza
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Read on every BOOT_SendPage call, so a change takes effect during a transfer.
    ''' </summary>
    Public Property Priority() As Boolean
        Get
            Return exxPriority
        End Get
        Set(ByVal value As Boolean)
            exxPriority = value
        End Set
    End Property

    Public Property CompatibleHardware() As Boolean
        Get
            Return exxCompatibleHardware
        End Get
        Set(ByVal value As Boolean)
            exxCompatibleHardware = value
        End Set
    End Property

    Public Property CompatibleSoftware() As Boolean
        Get
            Return exxCompatibleSoftware
        End Get
        Set(ByVal value As Boolean)
            exxCompatibleSoftware = value
        End Set
    End Property

    ''' <summary>
    ''' Read once, by StartBooting.
    ''' </summary>
    Public Property Restart() As Boolean
        Get
            Return exxRestart
        End Get
        Set(ByVal value As Boolean)
            exxRestart = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before StartBooting, which builds the IDs from it; reply filtering also uses it.
    ''' </summary>
    Public Property NND_source() As Byte
        Get
            Return exxNND_me
        End Get
        Set(ByVal value As Byte)
            exxNND_me = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into the phase timer whenever the timer is started.
    ''' </summary>
    Public Property TimerFAZA_Interval() As Integer
        Get
            Return exxTick
        End Get
        Set(ByVal value As Integer)
            exxTick = value
        End Set
    End Property

    ''' <summary>
    ''' The timeouts are copied into TimerTO each time a wait begins, so a change applies to later
    ''' waits.
    ''' </summary>
    Public Property TimeOut_Restart() As Integer
        Get
            Return exxTO_Restart
        End Get
        Set(ByVal value As Integer)
            exxTO_Restart = value
        End Set
    End Property

    Public Property TimeOut_Connect() As Integer
        Get
            Return exxTO_Connect
        End Get
        Set(ByVal value As Integer)
            exxTO_Connect = value
        End Set
    End Property

    Public Property TimeOut_Answer() As Integer
        Get
            Return exxTO_Answer
        End Get
        Set(ByVal value As Integer)
            exxTO_Answer = value
        End Set
    End Property

    Public Property TimeOut_Finish() As Integer
        Get
            Return exxTO_Finish
        End Get
        Set(ByVal value As Integer)
            exxTO_Finish = value
        End Set
    End Property

    Public ReadOnly Property AllBytes() As Integer
        Get
            Return exxAllBytes
        End Get
    End Property

    ''' <summary>
    ''' Bytes of the array passed so far, skipped ones included.
    ''' </summary>
    Public ReadOnly Property ExxBytes() As Integer
        Get
            Return exxByte
        End Get
    End Property

    Public Property SkipOffset() As Integer
        Get
            Return exxSkipOffset
        End Get
        Set(ByVal value As Integer)
            exxSkipOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Used up to zero when the range is jumped over, so it reads 0 after the skip.
    ''' </summary>
    Public Property SkipLen() As Integer
        Get
            Return exxSkipLen
        End Get
        Set(ByVal value As Integer)
            exxSkipLen = value
        End Set
    End Property

    ''' <summary>
    ''' Read at the finish step: _DirectFlash sends an execute command, _Nothing closes the session
    ''' without one, and any other value ends with an error.
    ''' </summary>
    Public Property Method() As enumBootMethod
        Get
            Return exxMethod
        End Get
        Set(ByVal value As enumBootMethod)
            exxMethod = value
        End Set
    End Property
End Class
