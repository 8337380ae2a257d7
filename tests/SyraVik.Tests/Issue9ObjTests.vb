Imports System.IO
Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit
Imports SyraVik

''' <summary>
''' Node objects (issue 9): object frames reach ctrlOBJ and frmOBJ as WM_VOBJ_EVENT through
''' modOBJ and user32's SendMessage (the stand-in stubs/user32, by the dllmap of SyraVik.exe.config).
''' Every control is created and disposed on the test's own thread, so SendMessage runs it there.
''' </summary>
Public Class Issue9ObjTests

    Private Const NND As Byte = &H20
    Private sent As New List(Of String)

    ''' <summary>Bus 1 as frmMain.Load leaves it; the main window has another node (21) selected.</summary>
    Private Sub Setup()
        ReDim modStartUp.arrCAN(4)
        For i As Integer = 1 To 4
            ReDim modStartUp.arrCAN(i).arrNND(255)
        Next
        ReDim modStartUp.arrNNDopen(4, 255)
        modCAN.g_can = 1
        modCC01.g_XAF.NND = &H21
        If modHwCAN.hwCAN Is Nothing Then
            modSyraVikSock.PORT_NUM_CAN_SERVER = FreePort()
            modHwCAN.hwCAN = New clsHwCAN
        End If
        AddHandler modHwCAN.hwCAN.eventCANsend, AddressOf OnSend
    End Sub

    Private Sub OnSend(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, ByRef _arr As Byte())
        sent.Add(Hex(_id) & " " & BitConverter.ToString(_arr, 0, _dlc))
    End Sub

    ''' <summary>A frame from the gateway, handed on as clsSyraVikServer does.</summary>
    Private Shared Sub Receive(ByVal id As Integer, ParamArray data() As Byte)
        Dim m As New clsUSB_SysTec.tCanMsgStruct
        m.m_dwID = id : m.m_bFF = &H80 : m.m_bDLC = CByte(data.Length)
        m.m_bData = New Byte(7) {}
        Array.Copy(data, m.m_bData, data.Length)
        modStartUp.evCAN.StoreResvMess(1, m, 0)
    End Sub

    <Fact>
    Public Sub ObjectFrame_ReachesCtrlOBJ_ThroughSendMessage()
        Setup()
        Using host As New Form, ctrl As New ctrlOBJ
            host.Controls.Add(ctrl) : host.Show()
            ctrl.Initialize(1, NND, 3)
            ' Event from node 20 object 3 to node FE: status 05, value 1234.
            Receive(&H21FC400, &HFF, 3, 5, 0, typeOBJ._Value, 0, &H12, &H34)

            Assert.Equal(5, CInt(ctrl.Status))
            Assert.Equal(&H1234, ctrl.Value)
            Assert.Equal("12 34", ctrl.ListBox_Value.Items(0))
            ' The status is also shown by the spin box; another object's frame changes nothing.
            Assert.Equal(5D, ctrl.NumericUpDown_Status.Value)
            Receive(&H21FC400, &HFF, 2, 7, 0, typeOBJ._Value, 0, 0, 1)
            Assert.Equal(&H1234, ctrl.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ValueEdit_SendsNewDataFrame()
        Setup()
        Using host As New Form, ctrl As New ctrlOBJ
            host.Controls.Add(ctrl) : host.Show()
            ctrl.Initialize(1, NND, 3)
            ' Layout of object 3 (IOBJ frame): function 1, value model unit + track bar.
            Receive(&H10200402, 3, 0, 1, &H13, 0, 0)
            Dim tb As TrackBar = ctrl.GroupBox_OBJ_ValueEdit.Controls("OBJ_TBL")
            Assert.True(tb.Visible)
            sent.Clear()
            tb.Value = &H456
            ' _NewData to node 20 from FE: object 3, source FF, value type 2, value 0456.
            Assert.Equal({"2841FC0 03-FF-00-00-02-00-04-56"}, sent.ToArray())
            sent.Clear()
            ctrl.NumericUpDown_Status.Value = 9
            Assert.Equal({"2841FC0 03-FF-00-00-00-00-00-09"}, sent.ToArray())
        End Using
        RemoveHandler modHwCAN.hwCAN.eventCANsend, AddressOf OnSend
    End Sub

    <Fact>
    Public Sub WindowCommands_ActOnFrmOBJ()
        Setup()
        Dim frm As New frmOBJ(1, NND, 4, True, False)
        Try
            frm.Show()
            Dim h As IntPtr = frm.ControlOBJ.Handle
            modOBJ.SendMessage(h, WndMsg.WM_VOBJ_EVENT, IntPtr.Zero, lP_comm._OnTop)
            Assert.True(frm.TopMost)
            modOBJ.SendMessage(h, WndMsg.WM_VOBJ_EVENT, IntPtr.Zero, lP_comm._TransparentOn)
            Assert.Equal(modStartUp.appOpacity, frm.Opacity, 2)
            modOBJ.SendMessage(h, WndMsg.WM_VOBJ_EVENT, IntPtr.Zero, lP_comm._OffTop)
            Assert.False(frm.TopMost)
            ' # > OBJ > Close All
            modOBJ.SendCommandAllOBJ(lP_comm._Close)
            Assert.True(frm.IsDisposed)
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SavePositions_WritesObjpLine_ThatMovesTheWindowBack()
        Setup()
        Dim file As String = Path.GetTempFileName()
        Dim frm As New frmOBJ(1, NND, 5, True, False)
        Try
            frm.Show()
            frm.Location = New Point(210, 130)
            frm.ControlOBJ.ChB_OnTop.Checked = True
            modOBJ.SavePositionAllOBJ(file)
            ' The file is closed after a second with no new line.
            Dim line As String = Nothing
            For i As Integer = 1 To 50
                Threading.Thread.Sleep(100)
                Try
                    line = IO.File.ReadAllText(file).Trim()
                    If line <> "" Then Exit For
                Catch ex As IOException
                End Try
            Next
            Assert.Equal("012005|210|130|1|0", line)

            ' Load Positions hands each line's key and position to the windows it opens.
            frm.Location = New Point(0, 0)
            Dim f() As String = Split(line, "|")
            modStartUp.evCAN.CauseEvent_NewPosition(f(0), f(1), f(2))
            Application.DoEvents()
            Assert.Equal(New Point(210, 130), frm.Location)
        Finally
            frm.Dispose()
            IO.File.Delete(file)
        End Try
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

End Class
