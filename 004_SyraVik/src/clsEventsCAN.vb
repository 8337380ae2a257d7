' Collects the program's CAN-side events, gives other code CauseEvent methods to raise them, and
' decodes each received CAN frame. StoreResvMess is attached to the hardware channel through
' AddEvents, or to a socket client through AddClientEvents. It classifies a frame by the message
' number derived from its id, then hands it to the OBJ_ decoders, raises events and broadcasts
' text lines. WaitMessage blocks the calling thread on a Monitor over this instance until
' StoreResvMess records a frame with the wanted id, or until OnTimer signals the timeout. The
' flags bResvMess and bTimeOut, the fields temp_id, temp_data and can_arr, and TimerTO carry the
' hand-off between the receiving thread and the waiting one.
Imports System.Threading
Imports System.Runtime.CompilerServices
Public Class clsEventsCAN
    Inherits System.Windows.Forms.NativeWindow
    ''' <summary>
    ''' Set only while WaitMessage runs and reset to Nothing when it ends; StoreResvMess reads its
    ''' presence as the sign that a waiter exists.
    ''' </summary>
    Private TimerTO As Timer


#Region " evSockReceiveMsg "
    Public Event evSockReceiveMsg(ByRef msg() As Byte)
    ''' <summary>
    ''' A Visual Basic event can only be raised inside its declaring class, so each CauseEvent
    ''' method lets other code fire the matching event to all subscribers.
    ''' </summary>
    Public Sub CauseEvent_evSockReceiveMsg(ByRef msg() As Byte)
        RaiseEvent evSockReceiveMsg(msg)
    End Sub
#End Region
#Region " evSyraVik_Alarm "
    Public Event evSyraVik_Alarm(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data() As Byte)
    Public Sub CauseEvent_evSyraVik_Alarm(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data() As Byte)
        RaiseEvent evSyraVik_Alarm(_can, _nnd, _cris, _data)
    End Sub
#End Region
#Region " evSyraVik_MessInfo "
    Public Event evSyraVik_MessInfo(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _id As Integer, ByRef _data() As Byte)

    ''' <summary>
    ''' Raises evSyraVik_MessInfo, passing _mess_info through as that event's _id argument.
    ''' </summary>
    Public Sub CauseEvent_evSyraVik_Serial(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByVal _mess_info As Integer, ByRef _data() As Byte)
        RaiseEvent evSyraVik_MessInfo(_can, _nnd, _cris, _mess_info, _data)
    End Sub


#End Region
#Region " evSyraVik_OBJ "
    Public Event evSyraVik_OBJ(ByVal _can As Byte, ByVal _comm As messOBJ, ByVal _nnd_dist As Byte, ByVal _num_dist As Byte, ByVal _status As Byte, ByVal _type_ev As eventOBJ, ByVal _type_val As typeOBJ)

    Public Sub CauseEvent_evSyraVik_OBJ(ByVal _can As Byte, ByVal _comm As messOBJ, ByVal _nnd_dist As Byte, ByVal _num_dist As Byte, ByVal _status As Byte, ByVal _type_ev As eventOBJ, ByVal _type_val As typeOBJ)
        RaiseEvent evSyraVik_OBJ(_can, _comm, _nnd_dist, _num_dist, _status, _type_ev, _type_val)
    End Sub

#End Region

#Region " evRecordsetsRefresh "
    Public Event evRecordsetsRefresh()
    Public Sub CauseEvent_RecordsetsRefresh()
        RaiseEvent evRecordsetsRefresh()
    End Sub
#End Region

#Region " evBalloonMessage "
    Public Event evBalloonMessage(ByVal timeout As Integer, ByVal tipTitle As String, ByVal tipText As String, ByVal tipIcon As System.Windows.Forms.ToolTipIcon)
    Public Sub CauseEvent_BalloonMessage(ByVal timeout As Integer, ByVal tipTitle As String, ByVal tipText As String, ByVal tipIcon As System.Windows.Forms.ToolTipIcon)
        RaiseEvent evBalloonMessage(timeout, tipTitle, tipText, tipIcon)
    End Sub
#End Region
#Region " evReconnectCAN "
    Public Event evReconnectCAN(_id As Integer)
    Public Sub CauseEvent_evReconnectCAN(ByVal _id As Integer)
        RaiseEvent evReconnectCAN(_id)
    End Sub
#End Region
#Region " evPrintMessage "
    Public Event evPrintMessage()
    Public Sub CauseEvent_PrintMessage()
        RaiseEvent evPrintMessage()
    End Sub

#End Region

#Region " evStatusMessage "
    Public Event evStatusMessage(ByVal _txt As String)
    Public Sub CauseEvent_StatusMessage(ByVal _txt As String)
        RaiseEvent evStatusMessage(_txt)
    End Sub


#End Region
#Region " evLogMessage "
    Public Event evLogMessage(ByVal _str As String)
    Public Sub CauseEvent_LogMessage(ByVal _str As String)
        RaiseEvent evLogMessage(_str)
    End Sub
#End Region
#Region " evCommandStart "
    Public Event evCommandStart()
    Public Sub CauseEvent_CommandStart()
        RaiseEvent evCommandStart()
    End Sub

#End Region
#Region " evCommandStop "
    Public Event evCommandStop()
    Public Sub CauseEvent_CommandStop()
        RaiseEvent evCommandStop()
    End Sub
#End Region
#Region " evDataSocket "
    Public Event evDataSocket()
    Public Sub CauseEvent_DataSocket()
        RaiseEvent evDataSocket()
    End Sub
#End Region

#Region " evNewCAN "
    Public Event evNewCAN(ByVal _can As Byte, sender As Object)
    Public Sub CauseEvent_evNewCAN(ByVal _can As Byte, sender As Object)
        RaiseEvent evNewCAN(_can, sender)
    End Sub
#End Region

#Region " evNewNND "
    Public Event evNewNND(ByVal _can As Byte, ByVal _nnd As Byte, sender As Object)
    Public Sub CauseEvent_evNewNND(ByVal _can As Byte, ByVal _nnd As Byte, sender As Object)
        RaiseEvent evNewNND(_can, _nnd, sender)
    End Sub
#End Region

#Region " evRemoveNND "
    Public Event evRemoveNND(sender As Object, e As SyraVik.SyraVikEvents.EventsArgs)
    Public Sub CauseEvent_evRemoveNND(sender As Object, e As SyraVik.SyraVikEvents.EventsArgs)
        RaiseEvent evRemoveNND(sender, e)
    End Sub
#End Region
#Region " evTickNND "
    Public Event evTickNND(sender As Object, e As SyraVik.SyraVikEvents.EventsArgs)
    Public Sub CauseEvent_evTickNND(sender As Object, e As SyraVik.SyraVikEvents.EventsArgs)
        RaiseEvent evTickNND(sender, e)
    End Sub
#End Region
#Region " NewChipMode "
    Public Event evNewChipMode(ByVal _mode As modCC01.ChipMode)
    Public Sub CauseEvent_NewChipMode(ByVal _mode As modCC01.ChipMode)
        RaiseEvent evNewChipMode(_mode)
    End Sub
#End Region

#Region " evDispose "
    Public Event evDispose()

#End Region
#Region " evTopMost "
    Public Event evTopMost(ByVal _OnTop As Boolean)
#End Region
#Region " evOpasity "
    Public Event evOpasity(ByVal _OnTop As Boolean)

#End Region

#Region " evNewPosition "
    Public Event evNewPosition(ByVal vobj As String, ByVal left As Integer, ByVal top As Integer)
    Public Sub CauseEvent_NewPosition(ByVal vobj As String, ByVal left As Integer, ByVal top As Integer)
        RaiseEvent evNewPosition(vobj, left, top)
    End Sub

#End Region
#Region " Responce "
    Public Event evSyraVik_MessBoot(ByVal _can As Byte, ByVal _nnd_source As Byte, ByVal _nnd_targ As Byte, ByVal _mess As Integer, ByRef _data() As Byte)
    Public Event evSyraVik_MessStream(ByVal _can As Byte, ByVal _nnd_source As Byte, ByVal _nnd_targ As Byte, ByVal _mess As Integer, ByRef _data() As Byte)
    Public Event evSyraVik_NameOBJ(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data() As Byte)
    Public Event evSyraVik_HelpOBJ(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte, ByRef _data() As Byte)
#End Region

    ''' <summary>
    ''' Routes the client's eventCANreceive into StoreResvMess, so frames from a socket client take
    ''' the same decoding path as frames from hwCAN.
    ''' </summary>
    Public Sub AddClientEvents(ByVal _client As clsSyraVikSOCK_OLD)
        AddHandler _client.eventCANreceive, AddressOf Me.StoreResvMess
    End Sub
    ''' <summary>
    ''' The handler must be the same AddressOf target that was added, otherwise RemoveHandler
    ''' detaches nothing.
    ''' </summary>
    Public Sub RemoveClientEvents(ByVal _client As clsSyraVikSOCK_OLD)
        RemoveHandler _client.eventCANreceive, AddressOf Me.StoreResvMess
    End Sub


    Public Sub AddEvents()
        AddHandler hwCAN.eventCANreceive, AddressOf Me.StoreResvMess
    End Sub
    ''' <summary>
    ''' Detaches from hwCAN before raising evDispose, so StoreResvMess gets no more hardware frames
    ''' while evDispose listeners run.
    ''' </summary>
    Public Sub CauseEvent_Dispose()
        RemoveHandler hwCAN.eventCANreceive, AddressOf Me.StoreResvMess
        RaiseEvent evDispose()
    End Sub

    ''' <summary>
    ''' Receives one frame from hwCAN or a socket client. Most branches pass a copy trimmed to DLC
    ''' bytes. ReDim Preserve allocates a new array, so _sCAN.m_bData keeps its full length.
    ''' </summary>
    Friend Sub StoreResvMess(ByVal _can As Byte, ByRef _sCAN As clsUSB_SysTec.tCanMsgStruct, ByVal _info As UInt32)


        Dim mess As String = ""
        ' The Select below tests this derived message number, not the raw id, so every range is in
        ' message-number terms.
        Dim _mess As Integer = g_mess(_sCAN.m_dwID)
        Dim strComm As String = ""
        ' Cleared on every frame unless a wake is still pending for a running WaitMessage. Only the
        ' boot acknowledgement with no pending request and the non-response frames in Case Else
        ' set it again, so other frames never wake WaitMessage.
        Dim bPending As Boolean = bResvMess AndAlso TimerTO IsNot Nothing
        If Not bPending Then bResvMess = False
        Dim i As Integer
        Dim _id As Integer = _sCAN.m_dwID ' идент.SyraVikI   прием
        Dim _dlc As Byte = _sCAN.m_bDLC ' длинна пакета
        Dim _nnd As Byte = g_nnd(_sCAN.m_dwID)
        Dim _FF As Boolean = (_sCAN.m_bFF <> 0) ' тип записи
        ' Stored before any dispatch so that a thread woken by PulseAll below reads the id and
        ' first data byte of this frame, unless that thread has not yet read a pending frame.
        ' Byte 0 is read even when the DLC is 0.
        If Not bPending Then
            temp_id = _id
            temp_data = _sCAN.m_bData(0)
        End If
        If isViewMess Then
            mess = "<" & PrepareCANmessage(_sCAN, "#" & _can & "  ")
            RaiseEvent evLogMessage(mess)
        End If
        ' A client logged in as LOG... gets every received frame (LOGOBJ).
        If logging Then logCanMessage(PrepareCANmessage(_sCAN, "#" & _can & "  "), False)
        ' Counted before dispatch, so frames that leave early through Exit Sub in the boot case
        ' are still counted.
        mess_Rx += 1
        Select Case _mess
            Case &H10000 ' Boot     
                ' 0x10000  0 00 100  00 0000 1 0000 0000    Ответ подтверждения принятого сообщения (для самого модуля !!!)

                RaiseEvent evSyraVik_MessInfo(_can, _nnd, g_cris(_sCAN.m_dwID), 268435456, _sCAN.m_bData)

                ' A value other than _WARNING means a boot request is outstanding, for example
                ' &H55 set by the response branch below. The acknowledgement is checked against
                ' it, the wait is cleared, and the sub returns without waking WaitMessage.
                If byteWaitRequest <> _WARNING Then
                    If _sCAN.m_bData(0) <> byteWaitRequest Then
                        Call PrintMessage("Error Request - " & Hex(_sCAN.m_bData(0)) & "h <> " & Hex(byteWaitRequest) & "h", "Red")
                    End If
                    byteWaitRequest = _WARNING
                    Exit Sub
                Else
                    ' With no outstanding boot request, the acknowledgement counts as an answer
                    ' for WaitMessage, which compares temp_id with the id it waits for.
                    bResvMess = True
                    With Me
                        System.Threading.Monitor.Enter(Me)
                        System.Threading.Monitor.PulseAll(Me)
                        System.Threading.Monitor.Exit(Me)
                    End With
                End If

            Case &H4000 ' Alarm     
                ' 0x4000  0 00 010  00 0000 0 0000 0001. <= 0 nnd  0x40nn  ALARM – код аппаратной неисправности – многоразовый тест SELF
                '00-04 - аппаратные неисправности
                '05-39 - аппаратные неисправности
                RaiseEvent evSyraVik_Alarm(_can, _nnd, g_cris(_sCAN.m_dwID), _sCAN.m_bData)

                ' Only alarms whose first data byte differs from _WARNING are broadcast, and only
                ' when SOCK_OBJ_BROADCAST is set. The line holds CAN, node and data bytes 0 and 1
                ' in hex.
                If _sCAN.m_bData(0) <> _WARNING Then
                    If SOCK_OBJ_BROADCAST Then
                        BroadcastAPP("ALARM|" & byteHEX(_can) & byteHEX(_nnd) & byteHEX(_sCAN.m_bData(0)) & byteHEX(_sCAN.m_bData(1)))
                        ' ‘ALARM|CAN |NND|ALARM.
                    End If
                End If

            Case &H2000000 To &H3FFFFFF ' Object      
                ' 0x2000000-0x3FFFFFF
                ' ------------------- MESSAGE OBJ ------------------------------
                Dim objCC01 As OBJ_STRUCT = Nothing
                ' The source node, destination node and command come from lookups on the id. Data
                ' bytes 0 to 3 give destination object, source object, status and event.
                objCC01.data = _sCAN.m_bData
                objCC01.can = _can

                objCC01.command = g_mess_obj(_id)
                objCC01.nnd_sour = g_nnd(_id)
                objCC01.nnd_dist = g_nnd_obj(_id)

                objCC01.obj_dist = _sCAN.m_bData(0)
                objCC01.obj_sour = _sCAN.m_bData(1)

                objCC01.status = _sCAN.m_bData(2)
                objCC01.event = _sCAN.m_bData(3)

                objCC01.dlc = _dlc


                objCC01.mess = lP_comm._CommOBJ

                ' A 4-byte frame carries only status, so the value fields are zeroed. Longer
                ' frames read type from byte 4, number from byte 5 and a 16-bit value from bytes 6
                ' and 7, so those frames are assumed to carry 8 bytes.
                If _dlc = 4 Then
                    objCC01.type_val = typeOBJ._Status
                    objCC01.num_val = 0
                    objCC01.val16 = 0
                Else
                    objCC01.type_val = _sCAN.m_bData(4)
                    objCC01.num_val = _sCAN.m_bData(5)
                    objCC01.val16 = valUInt16(_sCAN.m_bData(6), _sCAN.m_bData(7))
                End If

                Call OBJ_MessageDecode(objCC01)

            ' This field is the message number times 8 divided by 65536. For example, &H200000
            ' gives 16777216 / 65536 = 256.
            Case &H200000 To &H3FFFFF ' Messgae     
                ' Mess 0x200000-0x3FFFFF

                If SOCK_OBJ_BROADCAST Then
                    ' ‘MESS|CAN |NNR|IDH|IDL|DLC|DATA ’.
                    strComm = "MESS|" & byteHEX(_can) & byteHEX(_nnd) & intHEX((g_mess(_sCAN.m_dwID) * 8) / (256 * 256)) & byteHEX(_sCAN.m_bDLC)
                    'мессаге
                    For i = 0 To _sCAN.m_bDLC - 1
                        strComm = strComm & byteHEX(_sCAN.m_bData(i))
                    Next
                    BroadcastAPP(strComm)
                End If

            Case &H400000 To &H7FFFFF ' Boot Data       
                '   0x400000-0x7FFFFF

                If _sCAN.m_bDLC > 0 Then
                    ' DLC 0 is skipped here, so no event carries an empty boot-data array.
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)
                    RaiseEvent evSyraVik_MessBoot(_can, _nnd, g_nnd_obj(_sCAN.m_dwID), g_mess_obj(_sCAN.m_dwID), _data)
                End If

            Case &H4000000 To &H7FFFFFF ' Big Stream       
                '   0x4000000-0x7FFFFFF
                Dim _data() As Byte = _sCAN.m_bData
                ' No DLC check here: a DLC of 0 gives ReDim Preserve _data(-1), which is an empty
                ' array. The raw id, not g_mess_obj, is passed as the message argument.
                ReDim Preserve _data(_sCAN.m_bDLC - 1)
                RaiseEvent evSyraVik_MessStream(_can, g_nnd(_sCAN.m_dwID), g_nnd_obj(_sCAN.m_dwID), _sCAN.m_dwID, _data)

            Case &H10200000 To &H103FFFFF ' Inter Object Message       
                ' 0x10200000-0x103FFFFF  IOBJ - сообщения
                If _sCAN.m_bDLC > 1 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)

                    Call OBJ_InfoOBJ(_can, _nnd, g_cris(_sCAN.m_dwID), _data)


                    strComm = "IOBJ|" & byteHEX(_can) & byteHEX(_nnd)
                    'IOBJ message
                    For i = 0 To _sCAN.m_bDLC - 1
                        strComm = strComm & byteHEX(_sCAN.m_bData(i))
                    Next
                    BroadcastAPP(strComm)

                End If


            Case &H10400000 To &H105FFFFF ' Name Object Message       
                ' 0x10400000-0x105FFFFF  NOBJ - сообщения
                If _sCAN.m_bDLC > 1 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)

                    ' The name is decoded internally and also raised to listeners of
                    ' evSyraVik_NameOBJ, then broadcast as an NOBJ line.
                    Call OBJ_NameInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)
                    RaiseEvent evSyraVik_NameOBJ(_can, _nnd, g_cris(_sCAN.m_dwID), _data)

                    strComm = "NOBJ|" & byteHEX(_can) & byteHEX(_nnd)
                    'NOBJ message
                    For i = 0 To _sCAN.m_bDLC - 1
                        strComm = strComm & byteHEX(_sCAN.m_bData(i))
                    Next
                    BroadcastAPP(strComm)

                End If

            Case &H10600000 To &H107FFFFF ' Bits Info Message       
                ' 0x10600000-0x107FFFFF  сообщения-сопровождения полной информации
                If _sCAN.m_bDLC > 1 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)

                    Call OBJ_BitsInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)

                End If

            Case &H10800000 To &H109FFFFF ' Cross Message       
                ' 0x10800000-0x109FFFFF  «Перекрёстные» сообщения
                If (_sCAN.m_bDLC = 4 AndAlso _sCAN.m_bData(1) = 1) OrElse (_sCAN.m_bDLC = 6 AndAlso _sCAN.m_bData(1) = 2) Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)
                    Call OBJ_CrossInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)
                End If

            Case &H10A00000 To &H10BFFFFF ' Array Message       
                ' 0x10A00000-0x10BFFFFF  сообщения передачи больш массивов
                If _sCAN.m_bDLC > 5 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)
                    Call OBJ_ArrayInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)
                End If

            Case &H10E00000 To &H10FFFFFF ' Help Info Message       
                ' 0x10E00000-0x10FFFFFF  «информация HELP (семантика объекта SA)»
                If _sCAN.m_bDLC > 3 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)
                    Call OBJ_HelpInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)
                    RaiseEvent evSyraVik_HelpOBJ(_can, g_nnd(_sCAN.m_dwID), g_cris(_sCAN.m_dwID), _data)
                End If

            Case &H11000000 To &H111FFFFF ' User Info Message       
                ' 0x11000000-0x111FFFFF  «User Info»
                If _sCAN.m_bDLC > 3 Then
                    Dim _data() As Byte = _sCAN.m_bData
                    ReDim Preserve _data(_sCAN.m_bDLC - 1)
                    Call OBJ_UserInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _data)
                End If


            Case Else
                ' The mask keeps bits 21 to 28. For example, &H10012345 And &H1FE00000 =
                ' &H10000000, so it is a response; the ranges from &H10200000 upward were already
                ' matched above.
                If (_mess And &H1FE00000) = &H10000000 Then
                    'Response    0x10000000
                    If _dlc <> 0 Then
                        RaiseEvent evSyraVik_MessInfo(_can, _nnd, g_cris(_sCAN.m_dwID), _mess, _sCAN.m_bData)
                    End If

                    ' In boot mode a response makes this node the boot target and sends a one-byte
                    ' &H55 request to the boot id. The next acknowledgement in the &H10000 case is
                    ' then checked against &H55.
                    If isGoBoot Then
                        g_XAF.NND = _nnd

                        byteWaitRequest = &H55
                        MacroArrData(&H55, 0, 0, 0, 0, 0, 0, 0)

                        ' can_arr was filled by MacroArrData just before, with byte 0 = &H55.
                        hwCAN.SendCanMsg(g_can, g_id(&H10000), &H80, 1, can_arr)

                    End If

                    ' ‘ALARM|CAN |NNR|ALARM.
                    BroadcastAPP("ALARM|" & byteHEX(_can) & byteHEX(_nnd) & byteHEX(_OK))

                Else
                    '     "Response" - реакция по тегам ожидания      
                    ' The ISP routines (modCC01) read the answer's data from can_arr, which keeps a
                    ' pending frame's data as temp_id keeps its id.
                    If Not bPending Then Array.Copy(_sCAN.m_bData, can_arr, can_arr.Length)
                    ' Frames that match no range (and are not responses) wake WaitMessage; this
                    ' branch and the unrequested boot acknowledgement are the only dispatch paths
                    ' that do.
                    bResvMess = True
                    With Me
                        System.Threading.Monitor.Enter(Me)
                        System.Threading.Monitor.PulseAll(Me)
                        System.Threading.Monitor.Exit(Me)
                    End With
                End If
                Exit Select
        End Select


    End Sub
    ''' <summary>
    ''' Returns the first data byte of the first frame whose id equals __id, or _WARNING if the
    ''' timer fires first. Other frames wake the loop, are dropped, and the wait resumes.
    ''' </summary>
    Friend Function WaitMessage(ByVal __id As Long, Optional ByVal _print As Boolean = True, Optional ByVal _ms As Integer = 1000) As Byte

        bTimeOut = False
        WaitMessage = _WARNING

        ' A debug build waits 10 * 60 * 1000 = 600000 ms (ten minutes) instead of _ms.
        Dim ms As Integer = IIf(isDebug, 10 * 60 * 1000, _ms)
        Dim StateTimer As New TimerCallback(AddressOf Me.OnTimer)
        ' Due time and period are both ms, so OnTimer keeps firing every ms until the Dispose
        ' below.
        Me.TimerTO = New Timer(StateTimer, Nothing, ms, ms)

        Do While Not bTimeOut
            With Me
                System.Threading.Monitor.Enter(Me)
                ' The flag is rechecked after each wake because PulseAll comes from OnTimer as
                ' well as from any waking frame.
                Do While bResvMess = 0
                    System.Threading.Monitor.Wait(Me)
                Loop
                System.Threading.Monitor.Exit(Me)

            End With
            ' Cleared so the next pass blocks until another frame or tick sets it again.
            bResvMess = False
            ' A matching frame ends the wait even if the timer has just fired, so a late match
            ' still returns its data.
            If temp_id = __id Then

                WaitMessage = temp_data
                Exit Do
            End If
        Loop
        TimerTO.Dispose()
        ' Clearing the field tells StoreResvMess that no WaitMessage is running, so later frames
        ' overwrite temp_id, temp_data and can_arr again.
        TimerTO = Nothing

        If bTimeOut Then
            If _print Then Call PrintMessage("Time Out ... ", "Red")
        End If

    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread. Setting bResvMess as well as bTimeOut lets the waiting loop
    ''' pass its inner Wait, fail the id test, and then exit on bTimeOut.
    ''' </summary>
    Private Sub OnTimer(ByVal State As Object)
        bTimeOut = True

        bResvMess = True
        With Me
            System.Threading.Monitor.Enter(Me)
            'notify the worker thread to continue its work
            System.Threading.Monitor.PulseAll(Me)
            System.Threading.Monitor.Exit(Me)
        End With
    End Sub
End Class
