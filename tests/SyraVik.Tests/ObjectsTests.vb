Imports System.IO
Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit
Imports SyraVik

''' <summary>
''' Node objects: object frames reach ctrlOBJ and frmOBJ as WM_VOBJ_EVENT through
''' modOBJ and user32's SendMessage (the stand-in stubs/user32, by the dllmap of SyraVik.exe.config).
''' Every control is created and disposed on the test's own thread, so SendMessage runs it there.
''' </summary>
Public Class ObjectsTests

    Private Const NND As Byte = &H20
    Private sent As New List(Of String)
    Private lastBus As Byte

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
            modSyraVikSock.PORT_NUM_CAN_SERVER = AppServiceTests.FreePort()
            modHwCAN.hwCAN = New clsHwCAN
        End If
        AddHandler modHwCAN.hwCAN.eventCANsend, AddressOf OnSend
    End Sub

    Private Sub OnSend(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, ByRef _arr As Byte())
        sent.Add(Hex(_id) & " " & BitConverter.ToString(_arr, 0, _dlc))
        lastBus = _can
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

    ''' <summary>A registered window that tries the registrations' lock while it handles an object message.</summary>
    Private Class LockProbe
        Inherits Form
        Friend LockFree As Boolean
        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WndMsg.WM_VOBJ_EVENT Then
                LockFree = Threading.Monitor.TryEnter(modVOBJ.coll_hVOBJ, 1000)
                If LockFree Then Threading.Monitor.Exit(modVOBJ.coll_hVOBJ)
            End If
            MyBase.WndProc(m)
        End Sub
    End Class

    ''' <summary>
    ''' An object frame from the gateway's thread is sent to its windows outside the registrations'
    ''' lock: a window's thread may wait for that lock (re-registering its objects) while
    ''' SendMessage waits for that thread.
    ''' </summary>
    <Fact>
    Public Sub ObjectFrame_FromGatewayThread_SentOutsideTheLock()
        Setup()
        Using probe As New LockProbe
            modVOBJ.OBJ_AddHandle(1, NND, 3, "probe", New modVOBJ.collHandler With {.handler = probe.Handle})
            Try
                Dim t As New Threading.Thread(Sub() Receive(&H21FC400, &HFF, 3, 5, 0, typeOBJ._Value, 0, &H12, &H34))
                t.Start()
                Do Until t.Join(10) : Application.DoEvents() : Loop
                Assert.True(probe.LockFree)
            Finally
                modVOBJ.OBJ_RemoveHandle(1, NND, 3, "probe")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Edits in the object control send _NewData frames: the value, the status, and D in the cross
    ''' list, which clears the selected slot on the object's own bus and does nothing with no slot
    ''' selected. Text dropped on the finder that is no object is ignored.
    ''' </summary>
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

            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            Dim key As Reflection.MethodInfo = GetType(ctrlOBJ).GetMethod("ListBox_Cross_KeyPress", flags)
            sent.Clear()
            ctrl.ListBox_Cross.SelectedIndex = -1
            key.Invoke(ctrl, {ctrl.ListBox_Cross, New KeyPressEventArgs("D"c)})
            Assert.Empty(sent)
            ctrl.ListBox_Cross.SelectedIndex = 1
            modCAN.g_can = 2
            key.Invoke(ctrl, {ctrl.ListBox_Cross, New KeyPressEventArgs("D"c)})
            modCAN.g_can = 1
            Assert.Equal(1, lastBus)
            Assert.StartsWith("2841FC0 03-", sent.Single())

            ' The state button (status 9, bit 1 clear): pressing sends bit 2 set, releasing sends
            ' it clear, both on the object's bus.
            sent.Clear()
            modCAN.g_can = 2
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
            GetType(ctrlOBJ).GetMethod("Button_State_MouseDown", flags).Invoke(ctrl, {ctrl.Button_State, click})
            GetType(ctrlOBJ).GetMethod("Button_State_MouseUp", flags).Invoke(ctrl, {ctrl.Button_State, click})
            modCAN.g_can = 1
            Assert.Equal(1, lastBus)
            Assert.Equal({"0D", "09"}, sent.Select(Function(x) x.Split("-"c)(2)).ToArray())

            sent.Clear()
            GetType(ctrlOBJ).GetMethod("PictureBox_Finder_DragDrop", flags).Invoke(ctrl, {ctrl.PictureBox_Finder,
                New DragEventArgs(New DataObject("Text", "pump"), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)})
            Assert.Empty(sent)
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

    ''' <summary>The node: answers each data request of the program at once, as node 20 would.</summary>
    Private Sub NodeAnswers(_can As Byte, _id As UInt32, _FF As Byte, _dlc As Byte, ByRef _arr As Byte())
        If (_id And &HFFFFE000UI) <> &H2240000UI Then Exit Sub
        Dim obj As Byte = _arr(0)
        If _arr(4) = typeOBJ._Value Then
            Receive(&H21FC400, &HFF, obj, 5 + obj, 0, typeOBJ._Status, 0, 0, 0)
            Receive(&H21FC400, &HFF, obj, 5 + obj, 0, typeOBJ._Value, 0, 1, obj)
        End If
        If _arr(4) = typeOBJ._Cross Then Receive(&H21FC400, &HFF, obj, 5 + obj, 0, typeOBJ._Cross, 0, &H21, 3)
    End Sub

    ''' <summary>Answers Yes to the next message boxes.</summary>
    Private Shared Function AnswerYes() As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.Modal Then f.DialogResult = DialogResult.Yes
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' The main window's object list: a virtual node (serial 00000000) lists 128 objects, and any
    ''' of them can be selected.
    ''' </summary>
    <Fact>
    Public Sub ObjectList_VirtualNodeListsAllObjects()
        Setup()
        Dim dir As String = UpdateCheckTests.LoadCopy()
        modStartUp.arrCAN(1).arrNND(NND).NND = NND
        modStartUp.arrCAN(1).arrNND(NND).OBJs = 2
        modStartUp.arrCAN(1).arrNND(NND).SerialStr = "00000000"
        Using host As New Form, list As New listOBJ, c1 As New ctrlOBJ, c2 As New ctrlOBJ, c3 As New ctrlOBJ
            host.Controls.Add(list) : host.Show()
            list.FirstStart()
            list.Initialize(1, modStartUp.arrCAN(1).arrNND(NND), c1, c2, c3)
            Assert.Equal(128, list.Items.Count)
            list.SelectedIndex = 100
            Assert.Equal(100, list.OBJ)
        End Using
        RemoveHandler modHwCAN.hwCAN.eventCANsend, AddressOf OnSend
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub NodeWindow_ObjTab_MarkButton_AndObjsFileSavedAndLoaded()
        Setup()
        Dim dir As String = UpdateCheckTests.LoadCopy()
        Dim objs As String = Path.Combine(dir, "n20.objs")
        Dim row As XElement = modStartUp.xdocDB.Root.Element("NND").Elements("Element").First(Function(x) x.Element("NND_Number").Value = "32")
        row.Element("NND_PathOBJ").Value = objs
        ' Objects 0 and 1 have no records yet: the edits below make them.
        modStartUp.xdocDB.Root.Element("OBJ").Elements("Element").Where(Function(x) x.Element("OBJ_NND").Value = "4" AndAlso CInt(x.Element("OBJ_Number").Value) < 2).Remove()
        Dim objRow = Function(n As String) modStartUp.xdocDB.Root.Element("OBJ").Elements("Element").First(Function(x) x.Element("OBJ_NND").Value = "4" AndAlso x.Element("OBJ_Number").Value = n)
        modStartUp.arrCAN(1).arrNND(NND).NND = NND
        modStartUp.arrCAN(1).arrNND(NND).OBJs = 2
        modStartUp.arrCAN(1).arrNND(NND).SerialStr = "01020304"
        modStartUp.arrCAN(1).arrNND(&H21).OBJs = 1
        AddHandler modHwCAN.hwCAN.eventCANsend, AddressOf NodeAnswers
        Dim frm As New frmNND(1, NND, 1)
        Dim yes As Timer = AnswerYes()
        Try
            frm.Show()
            frm.TabControl_NND.SelectedTab = frm.TabPage_OBJ
            Dim list As listOBJ = frm.TabPage_OBJ.Controls.OfType(Of listOBJ)().First()
            list.SelectedIndex = 1
            ' Mark: the first click opens the box, the second saves it to TBus (node row 4). The
            ' designer hides the button and the Init group, and nothing in the program shows them.
            frm.Button_OBJ_Mark.Visible = True
            frm.Button_OBJ_Mark.PerformClick()
            frm.TextBox_OBJ_Mark.Text = "Pump"
            frm.Button_OBJ_Mark.PerformClick()
            Assert.Equal("Pump", objRow("1").Element("OBJ_Mark").Value)
            Assert.Contains("Pump", IO.File.ReadAllText(Path.Combine(dir, "TBus-5.0.xml")))
            ' The remark joins the record the mark made; object 0 gets a remark first, then a mark.
            frm.Button_OBJ_Discription.Visible = True
            frm.Button_OBJ_Discription.PerformClick()
            frm.TextBox_OBJ_Discription.Text = "Main pump"
            frm.Button_OBJ_Discription.PerformClick()
            list.SelectedIndex = 0
            frm.Button_OBJ_Discription.PerformClick()
            frm.TextBox_OBJ_Discription.Text = "Valve"
            frm.Button_OBJ_Discription.PerformClick()
            frm.Button_OBJ_Mark.PerformClick()
            frm.TextBox_OBJ_Mark.Text = "V1"
            frm.Button_OBJ_Mark.PerformClick()
            Assert.Equal("Main pump", objRow("1").Element("OBJ_Remark").Value)
            Assert.Equal("V1", objRow("0").Element("OBJ_Mark").Value)
            Assert.Equal(2, list.Items.Count)
            ' The filter boxes: object 0 is on, object 1 has no record and stays off.
            objRow("0").Element("OBJ_Filter").Value = "True"
            objRow("1").Remove()
            list.ViewList_OBJ(-1)
            Assert.Equal({True, False}, {list.GetItemChecked(0), list.GetItemChecked(1)})
            ' Enter in the objects count box with no number in it changes nothing.
            frm.TextBox_ALL_OBJ.Text = ""
            GetType(frmNND).GetMethod("TextBox_ALL_OBJ_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {frm.TextBox_ALL_OBJ, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(2, CInt(modStartUp.arrCAN(1).arrNND(NND).OBJs))

            ' Save OBJ data: status, cross and value of each object, as the node reports them.
            frm.GroupBox_OBJ_Init.Visible = True
            frm.Button_OBJ_Save.PerformClick()
            Assert.Equal({"00050100000005", "00050101002103", "00050102000100", "01060100000006", "01060101002103", "01060102000101"},
                         IO.File.ReadAllText(objs).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
            ' Load OBJ data to EEPROM: each line goes out as a default-data frame.
            sent.Clear()
            frm.Button_OBJ_Load.PerformClick()
            Dim loaded() As String = sent.Where(Function(x) x.StartsWith("2641FE0 ")).ToArray()
            Assert.Equal(6, loaded.Length)
            Assert.Equal("2641FE0 00-FF-05-01-00-00-00-05", loaded(0))
            Assert.Equal("2641FE0 01-FF-06-01-02-00-01-01", loaded(5))
        Finally
            yes.Dispose()
            frm.Close()     ' as the window's close box: its Closing handler drops its event handlers
            RemoveHandler modHwCAN.hwCAN.eventCANsend, AddressOf NodeAnswers
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
