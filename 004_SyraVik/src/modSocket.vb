Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Runs a TCP server that lets outside applications join by name, receive broadcasts and log lines,
''' and send pipe-separated commands. Those commands are turned into CAN frames, flash settings,
''' printouts or a restart. A background thread accepts connections and wraps each one in a
''' UserConnection. A connection enters the clientsAPP table, keyed by its name, only after it sends
''' a CONNECT command, and only table members receive BroadcastAPP traffic. RxSockCommandsAPP
''' dispatches each command. The SOCK_* and OBJ_SendMess_* builders parse hex fields two characters
''' per byte, compose a numeric CAN ID and payload, and pass them to hwCAN.SendCanMsg, while Logger
''' and logging name the single client that gets logCanMessage output.
''' </summary>
Module modSocket

#Region " Types "

    '==========================================================================================

    Private Const char_def As Char = "|"c

    '==========================================================================================

#End Region

#Region " Variables "

    '==========================================================================================
    '------------------------------------------------------------------------------------------
    Friend PORT_NUM_APP As Integer = 10000
    '------------------------------------------------------------------------------------------
    Private clientsAPP As New Hashtable()
    '------------------------------------------------------------------------------------------
    Friend listenerAPP As TcpListener
    Private listenerThreadAPP As Thread
    '------------------------------------------------------------------------------------------
    Private wdTime As Integer = 10000
    '------------------------------------------------------------------------------------------
    Public sock_flash_path As String
    Public sock_flash_can As Byte = 1S
    Public sock_flash_nnd As Byte = _WARNING
    '------------------------------------------------------------------------------------------
    Public Logger As String = "None"
    Public logging As Boolean
    '------------------------------------------------------------------------------------------
    Friend bConnSOCK As Boolean = True
    Private bTimeSOCK As Boolean = False
    Private TimerSOCK As Threading.Timer
    '------------------------------------------------------------------------------------------
    Friend WithEvents wdTimer As New Timers.Timer(wdTime)

    '==========================================================================================

#End Region

#Region " Private Functions "

    '==========================================================================================

    Public Sub StartSocketServers()
        listenerThreadAPP = New Thread(AddressOf DoListenAPP)
        listenerThreadAPP.Name = "SyraVik Thread >>> SOCKET APP SERVER"
        listenerThreadAPP.Start()
        DebugSocket("Listener APP started")
        wdTimer.Start()
    End Sub

    ''' <summary>
    ''' Stops the timer first, then sends OFF to every joined client while the connections still
    ''' work, then stops the listener. Stopping the listener makes the blocked AcceptTcpClient
    ''' throw, which ends DoListenAPP.
    ''' </summary>
    Public Sub StopSocketServers()
        wdTimer.Stop()
        BroadcastAPP("OFF")
        listenerAPP.Stop()
    End Sub

    '------------------------------------------------------------------------------------------

    Private Sub wdTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
        Handles wdTimer.Elapsed
        Try
            For Each de As DictionaryEntry In clientsAPP
                Dim client As UserConnection = CType(de.Value, UserConnection)
            Next
        Catch ex As Exception
        End Try
    End Sub

    '------------------------------------------------------------------------------------------

#Region " APP Socket "

    Private client As UserConnection
    Private mDispose As Boolean = False
    '------------------------------------------------------------------------------------------
    Private Sub clientDispose()
        mDispose = True
        client.Close()
    End Sub
    '------------------------------------------------------------------------------------------
    Private Sub DoListenAPP()
        Try
            listenerAPP = New TcpListener(IPAddress.Any, PORT_NUM_APP)

            listenerAPP.Start()

            Do ' Enter the listening loop.

                client = Nothing
                client = New UserConnection(listenerAPP.AcceptTcpClient())

                If mDispose Then Exit Do

                DebugSocket("New APP connection found: waiting for log-in")

            Loop While Not modStartUp.bDispose

        Catch ex As Exception
        End Try
        bConnSOCK = False
    End Sub
    '------------------------------------------------------------------------------------------
    Private Sub ConnectUserAPP(ByVal userName As String, ByVal sender As UserConnection)
        If clientsAPP.Contains(userName) Then
            ReplyToSenderAPP("REFUSE", sender)
            Exit Sub
        End If

        sender.Name = userName
        DebugSocket(userName & " connected")
        clientsAPP.Add(userName, sender)

        ReplyToSenderAPP("JOIN", sender)
    End Sub
    '------------------------------------------------------------------------------------------
    Private Sub DisconnectUserAPP(ByVal sender As UserConnection)
        Try
            DebugSocket(sender.Name & " disconnected")
            clientsAPP.Remove(sender.Name)
        Catch ex As Exception
        End Try
    End Sub
    '------------------------------------------------------------------------------------------
    Private Sub ReplyToSenderAPP(ByVal strMessage As String, ByVal sender As UserConnection)
        If Not sender.SendData(strMessage) Then
            ' A dropped LOG client ends logging, as its DISCONNECT does.
            If sender.Name = Logger Then logging = False
            clientsAPP.Remove(sender.Name)
        End If
    End Sub
    '------------------------------------------------------------------------------------------
    Private Sub SendToClientsAPP(ByVal strMessage As String, ByVal sender As UserConnection)
        Dim oneClient As UserConnection
        For Each de As DictionaryEntry In clientsAPP
            oneClient = CType(de.Value, UserConnection)
            If oneClient.Name <> sender.Name Then
                If Not oneClient.SendData(strMessage) Then
                    ' Disconnected
                End If
            End If
        Next
    End Sub
    '------------------------------------------------------------------------------------------
    Friend Sub BroadcastAPP(ByVal strMessage As String)
        Try
            Dim oneClient As UserConnection
            ' A copy, since a client that fails is removed and the rest still get the message.
            For Each de As DictionaryEntry In CType(clientsAPP.Clone(), Hashtable)
                oneClient = CType(de.Value, UserConnection)
                ReplyToSenderAPP(strMessage, oneClient)
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Recive messages from Socket "

    ''' <summary>
    ''' The first pipe-separated field picks the command, and the fields after it are its arguments.
    ''' A command that needs an argument but arrives without one raises IndexOutOfRangeException to
    ''' the caller. The return values of the CAN builders are not used here.
    ''' </summary>
    Friend Sub RxSockCommandsAPP(ByVal sender As UserConnection, ByVal data As String)
        Dim strArry() As String = data.Split(char_def)
        Select Case strArry(0)
            Case "OBJ"
                SOCK_OBJ_MessCAN(strArry(1))
            Case "IOBJ"
                SOCK_IOBJ_MessCAN(strArry(1))
            Case "MESS"
                SOCK_MESS_MessCAN(strArry(1))
            Case "FLASH"
                ' Example: FLASH|0A1F|name sets the CAN index to 10, the controller to 31 and the
                ' path to name.
                sock_flash_can = CByte("&H" & Mid(strArry(1), 1, 2))
                sock_flash_nnd = CByte("&H" & Mid(strArry(1), 3, 2))
                sock_flash_path = strArry(2)
            Case "CONNECT"
                ConnectUserAPP(strArry(1), sender)
                ' A client whose name starts with LOG becomes the single logging target, replacing
                ' any earlier one.
                If (Mid(strArry(1), 1, 3) = "LOG") AndAlso sender.Name = strArry(1) Then    ' joined, not refused
                    Logger = sender.Name
                    logging = True
                End If
            Case "DISCONNECT"
                ' Clears the logging target before removal, so logCanMessage stops looking that
                ' client up.
                If sender.Name = Logger Then
                    Logger = "None"
                    logging = False
                End If
                DisconnectUserAPP(sender)
            Case "RESTART"
                ' Only the argument RSUL starts a new instance of PATH_APP; any other argument is
                ' ignored.
                If strArry(1) = "RSUL" Then
                    Dim _pr As New Process()
                    _pr.SynchronizingObject = StartForm
                    _pr.StartInfo.FileName = PATH_APP
                    _pr.Start()
                End If
            Case "PRINTDB"
                If strArry(1) = "RSUL" Then
                    Try
                        ' Walks Table/PRINT/Element/PRINT_Text in xdocDB and prints each text. A
                        ' missing element yields Nothing, and the resulting exception is
                        ' swallowed, which ends the printout.
                        For Each x As XElement In xdocDB.Element("Table").Element("PRINT").Elements("Element")

                            For Each _xe As XElement In x.Elements("PRINT_Text")
                                PrintMessage(_xe.Value)
                            Next
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Case "BALLON"
                Try
                    ' Passes False as the third PrintMessage argument, whereas PRINTDB's calls
                    ' leave it at its default.
                    PrintMessage(strArry(1), , False)
                Catch ex As Exception
                End Try
            Case Else

                DebugSocket("Unknown message:" & data)

        End Select
    End Sub

#End Region

#Region " Packages Socket -> CAN "

    ' Пакет(ы) данных ОЧЕРЕДНОГО ОБЪЕКТА (10 или 19 байт) : (255 || 0032 || Address || Do || Data1 || Data2 || Data3 || Data4)
    Private Function SOCK_OBJ_MessCAN(ByRef _str As String) As Byte
        Dim _idLocalCAN, NND, IDobj, Do_obj, _len, _cnt_b, Pref, Func As Byte
        Dim Data(7) As Byte
        Dim Code As Int32
        Dim PID As Integer
        _idLocalCAN = CByte("&H" & Mid(_str, 1, 2))
        NND = CByte("&H" & Mid(_str, 3, 2))
        IDobj = CByte("&H" & Mid(_str, 5, 2))
        Do_obj = CByte("&H" & Mid(_str, 7, 2))
        Func = CByte("&H" & Mid(_str, 9, 2))
        Data(0) = IDobj
        Data(1) = _WARNING
        Data(2) = Do_obj
        Data(3) = Func
        ' Short form: an object byte equal to _WARNING sends only the first four bytes with a
        ' fixed PID. Any other object gets the fixed tail 2, _OK, _WARNING, _WARNING and a PID
        ' chosen by whether Func is 0.
        If Len(_str) = 10 Then
            If IDobj = _WARNING Then
                _len = 4
                PID = 33554432
            Else
                _len = 8
                Data(4) = 2S
                Data(5) = _OK
                Data(6) = _WARNING
                Data(7) = _WARNING
                PID = IIf(Func = 0, messOBJ._RequestData, messOBJ._Event)
            End If
        Else
            ' Any length other than ten is read as the long form. A Func other than 0, 1 or 3
            ' leaves PID at 0, so the ID is just NND*8192 + 8160.
            _len = 8
            Data(4) = CByte("&H" & Mid(_str, 11, 2))
            Data(5) = CByte("&H" & Mid(_str, 13, 2))
            Data(6) = CByte("&H" & Mid(_str, 15, 2))
            Data(7) = CByte("&H" & Mid(_str, 17, 2))
            Select Case Func
                Case 0 : PID = 35651584
                Case 1 : PID = 41943040
                Case 3 : PID = 33554432
            End Select
        End If
        Code = PID + NND * 8192 + 8160
        Return hwCAN.SendCanMsg(_idLocalCAN, CUInt(Code), 128, _len, Data)
    End Function

    ' Пакет данных ОЧЕРЕДНОГО ОБЪЕКТА (4 байта) : (255 || 0016 || Address)
    Private Function SOCK_IOBJ_MessCAN(ByRef _str As String) As Byte
        Dim _idLocalCAN, NND, IDobj As Byte
        Dim Code, PID, _len As Int32
        Dim Data(7) As Byte
        _idLocalCAN = CByte("&H" & Mid(_str, 1, 2))
        IDobj = CByte("&H" & Mid(_str, 3, 2))
        PID = 270532608
        Code = g_id_obj(PID, IDobj, _WARNING, _OK)
        _len = 1
        Data(0) = CByte("&H" & Mid(_str, 5, 2))
        Return hwCAN.SendCanMsg(_idLocalCAN, CUInt(Code), 128, _len, Data)
    End Function

    ' Пакет(ы) данных СООБЩЕНИЯ (11-10 или 19-18 байт ) : (255 || 4440 || SR || SS || 18 00000000 000000 || FFFF || FFFF || 18 11111111 111111)
    Private Function SOCK_MESS_MessCAN(ByRef _str As String) As Byte
        Dim _idLocalCAN, NND, IDser As Byte
        Dim Code, PID, _len, _ind, _cnt_b, _cnt_w, _mn, _cr, _cs, _data8 As Int32
        _idLocalCAN = CByte("&H" & Mid(_str, 1, 2))
        IDser = CByte("&H" & Mid(_str, 3, 2))
        _mn = CInt("&H" & Mid(_str, 5, 4))
        _cr = find_CRIS(IDser)
        PID = CInt(_mn * 65536 / 8) + IDser * 32 + _cr * 2
        _len = CInt("&H" & Mid(_str, 9, 2))
        Dim Data(7) As Byte
        _ind = 11
        For i As Integer = 0 To _len - 1
            Data(i) = CByte("&H" & Mid(_str, _ind, 2))
            _ind += 2
        Next
        Return hwCAN.SendCanMsg(_idLocalCAN, CUInt(PID), 128, _len, Data)
    End Function

#End Region

#Region " Packages to CAN object from APP "

    ''' <summary>
    ''' Same layout as the long OBJ form, but it always sends eight bytes with the fixed PID
    ''' 39845888 whatever Func is; the input needs at least eighteen hex characters.
    ''' </summary>
    Friend Function OBJ_SendMess_CANdefault(ByRef _str As String) As Byte
        Dim _idLocalCAN, NND, IDobj, Do_obj, Des, Func As Byte
        Dim PID, _len As Int32
        Dim DATA(7) As Byte
        Dim CanMess As UInt32
        _idLocalCAN = CByte("&H" & Mid(_str, 1, 2))
        NND = CByte("&H" & Mid(_str, 3, 2))
        IDobj = CByte("&H" & Mid(_str, 5, 2))
        Do_obj = CByte("&H" & Mid(_str, 7, 2))
        Func = CByte("&H" & Mid(_str, 9, 2))
        DATA(0) = IDobj
        DATA(1) = _WARNING
        DATA(2) = Do_obj
        DATA(3) = Func
        DATA(4) = CByte("&H" & Mid(_str, 11, 2))
        DATA(5) = CByte("&H" & Mid(_str, 13, 2))
        DATA(6) = CByte("&H" & Mid(_str, 15, 2))
        DATA(7) = CByte("&H" & Mid(_str, 17, 2))
        _len = 8
        PID = 39845888
        CanMess = CUInt(PID + NND * 8192 + 8160)
        Return hwCAN.SendCanMsg(_idLocalCAN, CUInt(CanMess), 128, _len, DATA)
    End Function

    ''' <summary>
    ''' Sends two characters of _name per frame, where _position is 1-based, DATA(6) takes the
    ''' character after it and DATA(7) the character at it. For "ABCD" at position 1 this gives
    ''' DATA(5)=1, DATA(6)=66 ('B') and DATA(7)=65 ('A'). _position+1 must lie within the name,
    ''' because Asc of the empty string that Mid returns past the end throws, and _position must fit
    ''' in a byte.
    ''' </summary>
    Friend Function OBJ_SendMess_CANsetName(ByVal _init As String, ByVal _name As String, ByVal _position As Integer) As Byte
        Dim _idLocalCAN, NND, IDobj, Do_obj, Des, i, k, Func As Byte
        Dim PID, _len As Int32
        Dim DATA(7) As Byte
        Dim CanMess As UInt32
        _idLocalCAN = CByte("&H" & Mid(_init, 1, 2))
        NND = CByte("&H" & Mid(_init, 3, 2))
        IDobj = CByte("&H" & Mid(_init, 5, 2))
        Do_obj = 0S
        Func = 1S
        DATA(0) = IDobj
        DATA(1) = _WARNING
        DATA(2) = Do_obj
        DATA(3) = Func
        DATA(4) = 4S
        DATA(5) = CByte(_position)
        DATA(6) = CByte(Asc(Mid(_name, _position + 1, 1)))
        DATA(7) = CByte(Asc(Mid(_name, _position, 1)))
        _len = 8
        PID = 39845888
        CanMess = CUInt(PID + NND * 8192 + 8160)
        Return hwCAN.SendCanMsg(_idLocalCAN, CUInt(CanMess), 128, _len, DATA)
    End Function

    ''' <summary>
    ''' Marks direction: toward CAN sends "LOGOBJ?&amp;&gt; " + message, and from CAN sends
    ''' "LOGOBJ?&lt;&amp; " + message. The logging client is looked up by Logger on each call, and
    ''' the send result is ignored, so a failed send does not clear logging here.
    ''' </summary>
    Public Sub logCanMessage(ByVal message As String, ByVal dir_toCan As Boolean)
        Dim toCAN As String = "&> "
        Dim fmCAN As String = "<& "
        If logging Then

            CType(clientsAPP(Logger), UserConnection).SendData("LOGOBJ?" & IIf(dir_toCan, toCAN, fmCAN) & message)

        End If
    End Sub

#End Region

#Region " Debug Socket "

    Private Sub DebugSocket(ByVal statusMessage As String)

    End Sub

#End Region

#End Region

End Module
