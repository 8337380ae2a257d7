Imports System.Runtime.InteropServices

''' <summary>
''' Routes object frames from the CAN bus to the windows registered in coll_hVOBJ, to the open node
''' window and to the start form, and builds outgoing object frames. Every hand-off to a window goes
''' through SendMessage with WM_VOBJ_EVENT.
''' </summary>
Public Module modOBJ
    ''' <summary>
    ''' Objects per node are numbered 0 to 127, and OBJ_MessageDecode drops frames with a higher
    ''' source object. The same 128 is passed as lParam for plain object frames, and it equals
    ''' lP_comm._CommOBJ (&amp;H80).
    ''' </summary>
    Public Const MAX_OBJ As Integer = 128

    ' Byte indexes into OBJ_STRUCT.data for the info frames OBJ_WM_MM_Info hands on: the object
    ' number, then the data bytes (count or fragment index, then the payload).
    Public Const RxID1 As Integer = 0
    Public Const RxD1 As Integer = 1
    Public Const RxD2 As Integer = 2
    Public Const RxD3 As Integer = 3
    Public Const RxD4 As Integer = 4
    Public Const RxD5 As Integer = 5

    ''' <summary>
    ''' Each scalar format is 16 plus the array code of the same width: 17 = 16 + 1, 18 = 16 + 2, 20
    ''' = 16 + 4, 24 = 16 + 8.
    ''' </summary>
    Public Enum FORMAT_IA As Byte
        FORMAT_IA_NOTHING = 0
        FORMAT_IA_ARRU8 = 1
        FORMAT_IA_ARRU16 = 2
        FORMAT_IA_ARRU32 = 4
        FORMAT_IA_ARRFLT = 8

        FORMAT_IA_BYTE = 17
        FORMAT_IA_HALF = 18
        FORMAT_IA_WORD = 20
        FORMAT_IA_FLT = 24

        FORMAT_IA_PERCENT = 32

        FORMAT_IA_VOLTAGE = 129
        FORMAT_IA_CURRENT = 140
        FORMAT_IA_TEMPERATURE = 144
        FORMAT_IA_PRESURE = 160
        FORMAT_IA_FREQUENCY = 176

    End Enum

    ''' <summary>
    ''' Opened by SavePositionAllOBJ and closed by the last timer tick. SavePositionOBJ drops lines
    ''' written outside that span.
    ''' </summary>
    Private obj_SW As System.IO.StreamWriter
    Private obj_SaveTimer As System.Threading.Timer

    ' Отправка по шине CAN + Cокет wifi в AirDat - Tspi
    '----------------------------------------------------------------------------------------------------
    Public Enum lP_comm As Integer
        _CommOBJ = &H80     ' обмен данными между OBJ
        _InfoOBJ = &H81     ' информация о запрошенном объекте (значение, статус, события)
        _NameOBJ = &H82     ' текстовая строка значения объекта
        _BitsOBJ = &H83     ' информация о битовых объектах
        _CrossOBJ = &H84    ' информация о пересечениях
        _ArrayOBJ = &H85    ' массив значений
        _HelpOBJ = &H87     ' вызов помощи для объекта
        _UserOBJ = &H88     ' пользовательская отладка
        _NewPosition = &HF8
        _SavePosition = &HF9 ' Сохранение расположения и размера VOBJ (CloudCube)
        _Close = &H10
        _Analizer = &H20
        _Enable = &HFA
        _OnTop = &HFB
        _OffTop = &HFC
        _TransparentOn = &HFD
        _TransparentOff = &HFE
        _Disable = &HFF
    End Enum

    Public Enum messOBJ As UInteger
        _Event = &H2000000
        _RequestData = &H2200000
        _ResetData = &H2400000
        _DefaultData = &H2600000
        _NewData = &H2800000
        _FactoryData = &H2A00000
        _RequestAll = &H3C00000
        _ClearCross = &H3E00000
    End Enum

    Public Enum typeOBJ As Byte
        _Status = 0
        _Cross = &H1
        _Value = &H2
        _Array = &H3
        _Name = &H4
    End Enum

    Public Enum eventOBJ As Byte
        _nothing = &H0
        _change = &H1
        _set = &H2
        _crossing = &H3
        _sync = &H4
        _mask_on = &H8
        _mask_off = &H9
        _New = &HA
        _group_mask_on = &H18
        _group_mask_off = &H19
        _group_new = &H1A
        _name = &H20
    End Enum

    '----------------------------------------------------------------------------------------------------
    Public Enum WndMsg
        WM_USER = &H400&
        WM_MOUSEMOVE = &H200&
        ''' <summary>
        ''' &amp;H400 + 32 = &amp;H420. Every receiving window must test for this same value.
        ''' </summary>
        WM_VOBJ_EVENT = WM_USER + 32
    End Enum

    ''' <summary>
    ''' SendMessage returns only after the target window has handled the message, so a pointer
    ''' passed in wParam only has to live for the call.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As WndMsg, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr


    '----------------------------------------------------------- значения атрибутов объекта
    Public Enum OBJ_SM_Func
        ____ = &H0
        fDEF = &H1
        fDEL = &H2

        fDAC = &H4
        fADC = &H6
        fCNT = &H7
        fPWM = &H7
    End Enum

    Public Enum OBJ_VM_Control
        _CB = 0
        _UD = 1
        _PB = 2
        _TB = 3
    End Enum

    Public Enum MASK_OBJ_STATUS
        keyswitch = &H2

        enable = &H1
        state = &H4
        inverse = &H8
        reserve = &H10

        delay = &H20
        handler = &H40
        guard = &H80
    End Enum

    ' объект состоит из трех состояний
    ' значения: изменилось - обновилось - текущее

    ' сохраняем состояние объекта для последующего сравнения с новым состоянием (изменение - обновление)
    Public Structure OBJ_WORK
        Dim change As Boolean
        Dim refresh As Boolean
        Dim present As Boolean
        Dim value As Boolean
        Dim save As Boolean
    End Structure

    ' список, где связываются OBJ и VOBJ
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=36, CharSet:=CharSet.Ansi)>
    Friend Structure OBJ_STRUCT
        ''' <summary>
        ''' index and extra sit at byte offsets 0 and 4. The senders patch these two Int32 fields in
        ''' the marshaled copy for each receiver, so they must stay first and in this order.
        ''' </summary>
        Dim index As Integer
        Dim extra As UInteger
        Dim time As UInteger
        Dim mess As lP_comm

        Dim command As messOBJ ' формат собщения

        Dim val16 As UInt16

        Dim dlc As Byte
        Dim [event] As Byte
        Dim can As Byte

        Dim nnd_sour As Byte
        Dim obj_sour As Byte
        Dim status As Byte
        Dim type_val As typeOBJ

        Dim nnd_dist As Byte
        Dim obj_dist As Byte
        Dim num_val As Byte

        ''' <summary>
        ''' Must hold exactly 8 bytes before marshaling. A New OBJ_STRUCT leaves it Nothing, so
        ''' ReDim it to 7 first.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim data() As Byte
    End Structure

    '--------------------------
    ' atrib messOBJ sour/cris
    Private obj_pos_save_now As Integer = 0

    Public Const MASK_OBJ_WORK_SAVE As Byte = &H80
    Public Const MASK_OBJ_CROSS_COUNT As Byte = &H3

    Public Const MASK_OBJ_STATUS_MODEL_LOCK_HVAL As Byte = &H80 ' блокировка изменения модели NET
    Public Const MASK_OBJ_STATUS_MODEL_LOCK_LVAL As Byte = &H40

    Public Const MASK_OBJ_SM_LOCK_HVAL As Byte = &H80
    Public Const MASK_OBJ_SM_LOCK_LVAL As Byte = &H40
    Public Const MASK_OBJ_SM_HANDL_VALUE As Byte = &H20
    Public Const MASK_OBJ_SM_HANDL_STATUS As Byte = &H10
    Public Const MASK_OBJ_SM_FUNC As Byte = &HF

    Public Const MASK_OBJ_VM_VERTICAL As Byte = &H80
    Public Const MASK_OBJ_VM_DECIMAL As Byte = &H40
    Public Const MASK_OBJ_VM_SIGN As Byte = &H20
    Public Const MASK_OBJ_VM_UNIT As Byte = &H10
    Public Const MASK_OBJ_VM_CONTROL As Byte = &HF
    Public Const MASK_OBJ_VM_CONTROL_HIGH As Byte = &HC
    Public Const MASK_OBJ_VM_CONTROL_LOW As Byte = &H3



    '           String          Name|Help
    '------------------------------
    '           Array           number of elements
    '                           2 byte / element
    '                           int / element - значение (при запросе - номер Flash)
    '------------------------------

    ' связь из программы SyraVik с объектами по макету (Virtual_OBJ)
    ' передача из модуля CAN в SyraVik
    '   lParam - код сообщения




    '================================================


    ' Разбор приема
    '   передача из SyraVik в модуль SocketC под NET
    '   WM_VOBJ_EVENT
    '   wParam - указатель на структуру OBJ_STRUCT
    '   lParam - сообщение
    '       Pld CommLan - содержание 
    '       Pld CommWifi - содержание


    '================================================

    Public Sub SendCommandAllOBJ(_comm As lP_comm)
        ' Sends one window command to every registered object window on bus g_can: nodes 0 to 254
        ' by objects 0 to 127, 32640 slots. wParam is zero, so receivers get only the command in
        ' lParam. The lock is taken per slot, so registrations can change between slots.
        Dim i_nnd As Byte
        Dim i_obj As Byte
        Dim collH As collHandler

        i_nnd = 0
        Do
            i_obj = 0
            Do
                For Each collH In OBJ_Handlers(g_can, i_nnd, i_obj)
                    SendMessage(collH.handler, WndMsg.WM_VOBJ_EVENT, 0, _comm)
                Next
                i_obj += 1
            Loop Until i_obj > 127

            i_nnd += 1
        Loop Until i_nnd > 254

    End Sub

    Public Sub SavePositionAllOBJ(FileName As String)
        Try
            If obj_SW IsNot Nothing Then obj_SW.Close()
            obj_SW = New System.IO.StreamWriter(FileName)
        Catch ex As Exception
            ' A non-Nothing state makes the timer routine skip the wait and go straight to closing
            ' and resetting its counter.
            TimerSavePos_Event(1)
            MsgBox("Restart SyraVik Utility")
            Exit Sub
        End Try

        ' Reset before the broadcast so every line the windows write in reply is counted from
        ' zero.
        obj_pos_save_now = 0
        SendCommandAllOBJ(lP_comm._SavePosition)

        Dim TimerCallback As New System.Threading.TimerCallback(AddressOf TimerSavePos_Event)
        Dim Timer As System.Threading.Timer
        ' One-shot timer: the first check runs one second later, and period 0 means it does not
        ' repeat.
        Timer = New System.Threading.Timer(TimerCallback, Nothing, 1000, 0)
        obj_SaveTimer = Timer
    End Sub

    Private Sub TimerSavePos_Event(State As Object)
        ' Starts at -1, so the first tick always differs from the counter (0 or more) and rearms.
        ' Closing therefore comes no earlier than two seconds after the save begins. Example: 3
        ' lines arrive in the first second; tick 1 compares 3 with -1 and waits, tick 2 compares 3
        ' with 3 and closes.
        Static last_obj_pos_save_now As Integer = -1

        If State Is Nothing Then
            ' Another second is granted as long as the line count grew since the previous tick.
            ' The file closes after a full second with no new line.
            If last_obj_pos_save_now <> obj_pos_save_now Then
                last_obj_pos_save_now = obj_pos_save_now

                Dim TimerCallback As New System.Threading.TimerCallback(AddressOf TimerSavePos_Event)
                Dim Timer As System.Threading.Timer
                Timer = New System.Threading.Timer(TimerCallback, Nothing, 1000, 0)
                obj_SaveTimer = Timer
                Exit Sub
            Else
                PrintMessage("Save OBJ pos. OK", "Black", False)
            End If
        End If

        Try
            ' Reset so the next save run starts again from the -1 sentinel.
            last_obj_pos_save_now = -1
            obj_SW.Close()
        Catch ex As Exception
            PrintMessage("Save OBJ pos. TO", "Black", False)
        End Try
    End Sub

    Public Sub SavePositionOBJ(_str As String)
        If obj_SW IsNot Nothing Then
            Try
                ' Failed writes are swallowed and not counted, so they do not extend the wait.
                obj_SW.WriteLine(_str)
                obj_pos_save_now += 1
            Catch ex As Exception
            End Try
        End If
    End Sub


#Region "prepare CAN message"
    Public Sub SendCanMsg_OBJ(ByVal can As Byte,
                        ByVal comm As messOBJ,
                        ByVal nnd_dist As Byte,
                        ByVal num_dist As Byte,
                        ByVal status As Byte,
                        Optional ByVal type_ev As eventOBJ = eventOBJ._nothing,
                        Optional ByVal type_val As typeOBJ = typeOBJ._Status,
                        Optional ByVal num_val As Byte = 0,
                        Optional ByVal val As Long = 0,
                        Optional ByVal nnd_sour As Byte = 254,
                        Optional ByVal num_sour As Byte = 255,
                        Optional ByVal cris_sour As Byte = 0)

        Dim bytearr(7) As Byte
        Dim dlc As Byte
        Dim id As Long

        ' _change frames carry only the first four bytes: destination object, source object,
        ' status and event.
        dlc = 8
        If type_ev = eventOBJ._change Then dlc = 4

        bytearr(0) = num_dist
        bytearr(1) = num_sour
        bytearr(2) = status
        bytearr(3) = CByte(type_ev)

        bytearr(4) = CByte(type_val)
        bytearr(5) = num_val
        ' Only the low 16 bits of val are sent, high byte first: val = &H1234 gives byte 6 = &H12
        ' and byte 7 = &H34.
        bytearr(6) = HByte(val)
        bytearr(7) = Lbyte(val)

        id = g_id_obj(comm, nnd_dist, nnd_sour, cris_sour)
        hwCAN.SendCanMsg(can, id, MAX_OBJ, dlc, bytearr)
    End Sub

#End Region

    ' Запрос имени, информации, объявлений
    ' собираем в ASCII строку
    Public Sub OBJ_InfoOBJ(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._InfoOBJ)
    End Sub


#Region "received CAN message"

    Public Sub OBJ_BitsInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._BitsOBJ)
    End Sub

    Public Sub OBJ_CrossInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._CrossOBJ)
    End Sub

    Public Sub OBJ_ArrayInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._ArrayOBJ)
    End Sub

    Public Sub OBJ_NameInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._NameOBJ)
    End Sub

    Public Sub OBJ_HelpInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._HelpOBJ)
    End Sub

    Public Sub OBJ_UserInfo(can As Byte, nnd As Byte, obj As Byte, ByRef arr() As Byte)
        OBJ_WM_MM_Info(can, nnd, arr, lP_comm._UserOBJ)
    End Sub

    ''' <summary>
    ''' Precondition: arr holds 2 to 8 bytes. arr(0) is the destination object and selects the
    ''' registered windows; arr(1) is the source object. An empty array fails at arr(0), and more
    ''' than 8 bytes fail the copy into data, both before the Try.
    ''' </summary>
    Public Sub OBJ_WM_MM_Info(can As Byte, nnd As Byte, ByRef arr() As Byte, lp_comm As lP_comm)
        Dim OBJs As OBJ_STRUCT
        Dim Pnt_OBJs As IntPtr
        Dim i_handler As Integer

        OBJs = New OBJ_STRUCT
        OBJs.can = can
        OBJs.nnd_sour = nnd
        OBJs.obj_dist = arr(0)
        OBJs.obj_sour = arr(1)
        OBJs.mess = lp_comm
        OBJs.dlc = CByte(arr.Length)

        ' Sizes data to the 8 bytes the marshaler expects. Only dlc bytes are copied in, and the
        ' rest stay zero.
        ReDim Preserve OBJs.data(7)

        Array.Copy(arr, OBJs.data, OBJs.dlc)

        ' The buffer is freed in Finally right after the last SendMessage, so receivers must copy
        ' what they need while handling the message.
        Pnt_OBJs = Marshal.AllocHGlobal(Marshal.SizeOf(OBJs))
        Try
            Marshal.StructureToPtr(OBJs, Pnt_OBJs, False)

            For Each VOBJ_hand As collHandler In OBJ_Handlers(can, nnd, arr(0))
                ' The same buffer is reused for every receiver. Only index and extra are
                ' rewritten; everything else stays as first marshaled.
                Marshal.WriteInt32(Pnt_OBJs, 0, VOBJ_hand.index)
                Marshal.WriteInt32(Pnt_OBJs, 4, VOBJ_hand.extra)

                SendMessage(VOBJ_hand.handler, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, lp_comm)
            Next
            ' The node window or start form gets the buffer with index and extra left from the
            ' last registered window, if there was one. The start form is notified only when no
            ' node window is open and the frame came from the current bus and node.
            i_handler = arrNNDopen(can, nnd)
            If i_handler Then
                SendMessage(i_handler, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, CType(lp_comm, IntPtr))
            Else
                If g_can = can And nnd = g_XAF.NND Then

                    SendMessage(StartForm.CheckListOBJ_messHandle, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, lp_comm)
                End If
            End If

        Catch ex As Exception
        Finally
            Marshal.FreeHGlobal(Pnt_OBJs)
        End Try
    End Sub
#End Region


    Friend Sub OBJ_MessageDecode(ByRef OBJs As OBJ_STRUCT)
        Dim SendStr As String
        Dim Pnt_OBJs As IntPtr
        Dim i_handler As Integer

        ' Source objects above 127 and events of 8 and above (mask, group and name events) are
        ' dropped before any broadcast or window message.
        If OBJs.obj_sour >= MAX_OBJ Then Exit Sub
        If OBJs.[event] >= 8 Then Exit Sub

        ' Широковещательная рассылка

        SendStr = ""
        ' Broadcast text is "OBJ|" followed by 18 hex digits: can, source node, data(1) to
        ' data(3), then data(4) to data(7), or eight zeros when dlc is not 8.
        If SOCK_OBJ_BROADCAST Then
            SendStr += byteHEX(OBJs.can)
            SendStr += byteHEX(OBJs.nnd_sour)

            SendStr += byteHEX(OBJs.data(1))
            SendStr += byteHEX(OBJs.data(2))

            SendStr += byteHEX(OBJs.data(3))

            If OBJs.dlc = 8 Then
                SendStr += byteHEX(OBJs.data(4))
                SendStr += byteHEX(OBJs.data(5))
                SendStr += byteHEX(OBJs.data(6))
                SendStr += byteHEX(OBJs.data(7))
            Else
                SendStr += "00000000"
            End If

            BroadcastAPP("OBJ|" + SendStr)
        End If

        Pnt_OBJs = Marshal.AllocHGlobal(Marshal.SizeOf(OBJs))
        Try
            Marshal.StructureToPtr(OBJs, Pnt_OBJs, False)

            ' Unlike OBJ_WM_MM_Info, both the node window and the start form can be notified here.
            ' Both are sent to before the per-object windows, so they see index and extra
            ' unpatched.
            i_handler = arrNNDopen(OBJs.can, OBJs.nnd_sour)
            If i_handler Then SendMessage(i_handler, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, MAX_OBJ)

            If g_can = OBJs.can AndAlso OBJs.nnd_sour = g_XAF.NND Then

                SendMessage(StartForm.CheckListOBJ_messHandle, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, MAX_OBJ)
            End If

            For Each VOBJ_hand As collHandler In OBJ_Handlers(OBJs.can, OBJs.nnd_sour, OBJs.obj_sour)
                Marshal.WriteInt32(Pnt_OBJs, 0, VOBJ_hand.index)
                Marshal.WriteInt32(Pnt_OBJs, 4, VOBJ_hand.extra)

                SendMessage(VOBJ_hand.handler, WndMsg.WM_VOBJ_EVENT, Pnt_OBJs, MAX_OBJ)
            Next

        Catch ex As Exception
        Finally
            Marshal.FreeHGlobal(Pnt_OBJs)
        End Try
    End Sub

End Module
