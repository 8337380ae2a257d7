Imports System.Drawing
Imports System.Windows.Forms
Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports SyraVik

''' <summary>
''' The jobs on the CAN bus through the gateway. The gateway side of each test is a plain
''' TCP client speaking the 16-byte frames, as stubs/gateway does.
''' </summary>
Public Class BusJobsTests

    ''' <summary>A gateway connected to hwCAN's server on a fresh port, chosen as # > Port does.</summary>
    Friend Class Gateway
        Implements IDisposable
        Dim tcp As New TcpClient
        Dim s As NetworkStream

        Sub New()
            Dim tray As IntPtr = TrayForm.Handle   ' the accept posts a balloon to the tray form
            ' clsBoot's timers synchronize on frmMain's default instance: a new one each test, with no
            ' window until a test makes it (LoadAllFlashesNodeFromCrisFolder, whose Read serves it).
            If SyraVik.My.MyProject.Forms.frmMain.IsHandleCreated Then SyraVik.My.MyProject.Forms.frmMain = Nothing
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            PORT_NUM_CAN_SERVER = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
            hwCAN = Nothing     ' the server joins the hwCAN it finds, so it waits for this one
            hwCAN = New clsHwCAN
            evCAN.CauseEvent_evReconnectCAN(0)
            Threading.Thread.Sleep(300)     ' the server's teardown of the last link closes its shared socket
            For i As Integer = 1 To 100
                Try
                    tcp.Connect(IPAddress.Loopback, PORT_NUM_CAN_SERVER)
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                    If i Mod 20 = 0 Then evCAN.CauseEvent_evReconnectCAN(0)
                End Try
            Next
            s = tcp.GetStream()
            s.ReadTimeout = 3000
        End Sub

        ''' <summary>Ends the link from the gateway's side and connects again, as a restarted gateway does.</summary>
        Sub Reconnect()
            tcp.Close()
            Threading.Thread.Sleep(500)     ' the server sees the end and listens again
            tcp = New TcpClient
            tcp.Connect(IPAddress.Loopback, PORT_NUM_CAN_SERVER)
            s = tcp.GetStream()
            s.ReadTimeout = 3000
        End Sub

        ''' <summary>A frame: port 0-3, DLC code, id (bit 30 extended), data bytes 8-15; byte 0 the CRC.</summary>
        Shared Function Frame(ByVal port As Byte, ByVal dlc As Byte, ByVal id As UInteger, ParamArray data() As Byte) As Byte()
            Dim f(15) As Byte
            f(2) = port : f(3) = dlc << 4
            BitConverter.GetBytes(id).CopyTo(f, 4)
            data.CopyTo(f, 8)
            f(0) = CalculateCRC8_TAB(f, 0, 1, 15)
            Return f
        End Function

        ''' <summary>The status answer for CAN1: lost 5, balance 0, rx 64 and txFree mailboxes free.</summary>
        Sub Status(ByVal txFree As Byte)
            Send(Frame(0, 10, 5, 0, 0, 0, 0, 64, txFree))
        End Sub

        Sub Send(ByVal f() As Byte)
            s.Write(f, 0, f.Length)
            Threading.Thread.Sleep(200)
        End Sub

        ''' <summary>The next frame from the program, the FF FF receipts skipped; Nothing after ms.</summary>
        Function Read(Optional ByVal ms As Integer = 3000) As Byte()
            Dim fr(15) As Byte, n As Integer = 0, t0 As DateTime = Now
            Try
                Do While n < 16
                    If (Now - t0).TotalMilliseconds > ms Then Return Nothing
                    ' Meanwhile this thread's windows are served (clsBoot's timers, when its main window is here).
                    If Not s.DataAvailable Then Application.DoEvents() : Threading.Thread.Sleep(5) : Continue Do
                    Dim r As Integer = s.Read(fr, n, 16 - n)
                    If r = 0 Then Return Nothing
                    n += r
                    While n >= 2 AndAlso fr(0) = &HFF AndAlso fr(1) = &HFF
                        Array.Copy(fr, 2, fr, 0, n - 2)
                        n -= 2
                    End While
                Loop
            Catch ex As IO.IOException
                Return Nothing
            End Try
            Return fr
        End Function

        Sub Dispose() Implements IDisposable.Dispose
            tcp.Close()
            evCAN.CauseEvent_evReconnectCAN(0)      ' the server's send timer ends with its socket
            hwCAN = Nothing     ' the next test's hwCAN gets its own server, as at a start
        End Sub
    End Class

    ''' <summary># > Port reconnects; the status answer reaches hwCAN; "u" sends the free-buffer frame.</summary>
    <Fact>
    Public Sub PortStatusAndFreeBuffer()
        g_can = 1
        Using gw As New Gateway
            gw.Status(64)
            Assert.True(hwCAN.isConnected)
            Assert.Equal(CByte(64), hwCAN.TxMbxFree)
            Assert.Equal(5UI, hwCAN.MessLost)
            clsSyraVikServer.ClientBuffFree(g_can)
            Dim f() As Byte = gw.Read()
            Assert.Equal(12 << 4, CInt(f(3)))
            Assert.Equal(CByte(1), f(1))
        End Using
    End Sub

    ''' <summary>A gateway that ends and connects again is served, without # > Port.</summary>
    <Fact>
    Public Sub GatewayThatReconnectsIsServed()
        g_can = 1
        Using gw As New Gateway
            gw.Status(64)
            gw.Reconnect()
            gw.Status(64)
            clsSyraVikServer.ClientBuffFree(g_can)
            Assert.Equal(12 << 4, CInt(gw.Read()(3)))
        End Using
    End Sub

    ''' <summary>"All" (its check box, and isAll that the remote commands set) runs with no node listed.</summary>
    <Fact>
    Public Sub All_RunsWithNoNodeListed()
        Dim start As frmMain = StartForm
        Using form As New frmMain
            StartForm = form
            form.CheckBox_All.Checked = True
            Assert.True(isAll)
        End Using
        StartForm = start
    End Sub

    ''' <summary>The bus load graph: the newest sample's receive bar is drawn on top of its transmit bar.</summary>
    <Fact>
    Public Sub BusLoadGraph_StacksReceiveOnTransmit()
        Using form As New frmMain, bmp As New Bitmap(form.ClientSize.Width, form.ClientSize.Height), g As Graphics = Graphics.FromImage(bmp)
            form.BusBusyView_Init()
            mess_Tx = 5 << 5
            mess_Rx = 5 << 5
            form.BusBusyView_Refresh()
            GetType(frmMain).GetMethod("OnPaint", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {New PaintEventArgs(g, form.ClientRectangle)})
            Dim baseline As Integer = GetType(frmMain).GetField("bbvDY", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)
            Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(0, baseline - 2).ToArgb)
            Assert.Equal(Color.Lime.ToArgb, bmp.GetPixel(0, baseline - 8).ToArgb)
        End Using
        mess_Tx = 0
        mess_Rx = 0
    End Sub

    Private Shared ReadOnly infos As New List(Of String)
    Private Shared Sub OnInfo(ByVal can As Byte, ByVal nnd As Byte, ByVal cris As Byte, ByVal id As Integer, ByRef data() As Byte)
        SyncLock infos
            infos.Add(String.Format("{0}/{1:X2}/{2} {3:X}:{4}", can, nnd, cris, id, BitConverter.ToString(data)))
        End SyncLock
    End Sub

    ''' <summary>
    ''' A node's answer to the info request reaches frmMain's handler as (CAN, NND, CRIS). With Go
    ''' boot on, the program answers it with the &H55 request.
    ''' </summary>
    <Fact>
    Public Sub NodeAnswerIsReported()
        g_can = 1
        infos.Clear()
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
        Dim start As frmMain = StartForm
        Try
            Using gw As New Gateway, form As New frmMain
                gw.Send(Gateway.Frame(0, 8, &H40000000UI Or &H10000442UI, &H41, &H50, &H50, &H20, 7, 1, 4, 1))
                Assert.Equal({"1/22/1 10000000:41-50-50-20-07-01-04-01"}, infos.ToArray)

                StartForm = form
                isGoBoot = True
                gw.Status(64)
                gw.Send(Gateway.Frame(0, 8, &H40000000UI Or &H10000442UI, &H41, &H50, &H50, &H20, 7, 1, 4, 1))
                Dim f() As Byte = gw.Read()
                Assert.Equal(CByte(&H55), f(8))
                isGoBoot = False
            End Using
        Finally
            StartForm = start
            byteWaitRequest = _WARNING
            RemoveHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
        End Try
    End Sub

    Private Shared ReadOnly logLines As New List(Of String)
    Private Shared Sub OnLog(ByVal line As String)
        SyncLock logLines
            logLines.Add(line)
        End SyncLock
    End Sub

    ''' <summary>With View Messages on, a received frame gives the LOG line whose columns the filters read.</summary>
    <Fact>
    Public Sub ViewMessagesLogsFrame()
        g_can = 1
        logLines.Clear()
        bViewMess = True
        AddHandler evCAN.evLogMessage, AddressOf OnLog
        Try
            Using gw As New Gateway
                gw.Send(Gateway.Frame(0, 4, &H40000000UI Or &H10000442UI, 0, 0, &H12, &H34))
                Dim line As String = logLines.Single
                Assert.StartsWith("<80002210   00 00 12 34 __ __ __ __  #1", line)
                Assert.Equal("22", Mid(line, 6, 2))     ' NND column
                Assert.Equal("1", Mid(line, 8, 1))      ' CRIS column
            End Using
        Finally
            RemoveHandler evCAN.evLogMessage, AddressOf OnLog
            bViewMess = False
        End Try
    End Sub

    ''' <summary>A control or menu item of a main window that was created but not loaded.</summary>
    Private Shared Function Ctl(ByVal form As frmMain, ByVal name As String) As Object
        Return GetType(frmMain).GetField("_" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)
    End Function

    Private Shared Sub ClickMenu(ByVal form As frmMain, ByVal item As String)
        DirectCast(Ctl(form, item), MenuItem).PerformClick()
    End Sub

    ''' <summary>The shipped data files, copied to a new folder and loaded as at the start; the node table emptied.</summary>
    Private Shared Function LoadDataCopy() As String
        Dim dir As String = UpdateCheckTests.LoadCopy()
        ReDim arrCAN(4)
        For i As Integer = 1 To 4
            ReDim arrCAN(i).arrNND(255)
        Next
        Return dir
    End Function

    ''' <summary># > Set Time > UTC sends the BCD time frame to all nodes.</summary>
    <Fact>
    Public Sub SetTimeUtcSendsBcdFrame()
        g_can = 1
        Using gw As New Gateway, form As New frmMain
            gw.Status(64)
            ClickMenu(form, "MenuItem_SetTimeUTC")
            Dim f() As Byte = gw.Read()
            Dim now As DateTime = Date.UtcNow
            Assert.Equal(&H40000000UI Or &H5FDEUI, BitConverter.ToUInt32(f, 4))
            Assert.Equal({&HFF, BYTE_2_BCD(now.Hour), &HFF, BYTE_2_BCD(now.Day), BYTE_2_BCD(now.Month), BYTE_2_BCD(now.Year - 2000)},
                         {f(8), f(11), f(12), f(13), f(14), f(15)})
        End Using
    End Sub

    Private Shared Sub OnAlarm(ByVal can As Byte, ByVal nnd As Byte, ByVal cris As Byte, ByRef data() As Byte)
        OnInfo(can, nnd, cris, &H4000, data)
    End Sub

    ''' <summary># > Message > Demo adds the chosen node from its TBus row, and removes it by the disconnect alarm.</summary>
    <Fact>
    Public Sub DemoAddsAndRemovesNode()
        LoadDataCopy()
        g_can = 1
        infos.Clear()
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
        AddHandler evCAN.evSyraVik_Alarm, AddressOf OnAlarm
        Try
            Using form As New frmMain
                Dim nud As NumericUpDown = Ctl(form, "NumericUpDown_NND")
                nud.Minimum = 32 : nud.Value = 32
                ClickMenu(form, "MenuItem_DemoAddNND")
                ClickMenu(form, "MenuItemDemo_RemoveNND")
            End Using
            ' node &H20 "Battery": manufacturer 1, MCU 2, 4 OBJs, OBJ model 1
            Assert.Equal({"1/20/1 10000000:00-00-00-00-01-02-04-01", "1/20/1 4000:01-00-00-00-00-00-00-00"}, infos.ToArray)
        Finally
            RemoveHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
            RemoveHandler evCAN.evSyraVik_Alarm, AddressOf OnAlarm
        End Try
    End Sub

    ''' <summary>
    ''' The start restores the CRIS group of Registry.xml, and choosing a group, after another
    ''' one, fills the node combo and NND box with its nodes; its MCU list sets the group's MCU and the
    ''' MCU of its nodes in TBus-5.0.xml (the CC01 node sits in the Service group and keeps its own).
    ''' </summary>
    <Fact>
    Public Sub McuPerCrisUpdatesTBus()
        Dim dir As String = LoadDataCopy()
        Dim events As clsEventsCAN = evCAN, start As frmMain = StartForm
        evCAN = New clsEventsCAN    ' the handlers that Load adds stay with this window
        arrCAN = Nothing            ' as at the start: Load makes the node table
        Try
            Using form As New frmMain
                ' its settings' Load (the other Load handler asks for the Nina font): Registry.xml's CRIS 1, Power
                GetType(frmMain).GetMethod("frmMain_Load", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {form, EventArgs.Empty})
                DirectCast(Ctl(form, "TimerHalfSEC"), Timers.Timer).Stop()
                Dim cris As ComboBox = Ctl(form, "ComboBox_CRIS"), nnd As ComboBox = Ctl(form, "ComboBox_NND")
                Dim nud As NumericUpDown = Ctl(form, "NumericUpDown_NND")
                Dim shown As Func(Of Object()) = Function() {nnd.Items(0), nnd.Items(nnd.Items.Count - 1), nud.Value}
                Assert.Equal({"20", "3F", 32D}, shown())
                cris.SelectedIndex = 0
                cris.SelectedIndex = 1
                Assert.Equal({"20", "3F", 32D}, shown())
                DirectCast(Ctl(form, "TSComboBox_MCU"), ToolStripComboBox).SelectedIndex = 2    ' STM32F2xxxE
            End Using
        Finally
            evCAN = events : StartForm = start : hwCAN = Nothing
        End Try
        Dim db As XDocument = XDocument.Load(IO.Path.Combine(dir, "TBus-5.0.xml"))
        Assert.Equal("STM32F2xxxE", db...<CRIS>.<Element>(1).<CRIS_MCU_name>.Value)
        Assert.Equal({"1", "1", "1", "4", "4", "3", "4", "4"}, db...<NND>.<Element>.<NND_MCU>.Select(Function(x) x.Value).ToArray)
    End Sub

    ''' <summary>
    ''' The log's object filter (TBus OBJ_Filter, read at Load) lets node 1's object 1 through and
    ''' drops its object 5 and an object number past 127.
    ''' </summary>
    <Fact>
    Public Sub LogFilter_PassesTheObjectsMarkedInTBus()
        LoadDataCopy()
        Dim events As clsEventsCAN = evCAN, start As frmMain = StartForm
        evCAN = New clsEventsCAN    ' the handlers that Load adds stay with this window
        arrCAN = Nothing
        Try
            Using form As New frmMain
                GetType(frmMain).GetMethod("frmMain_Load", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {form, EventArgs.Empty})
                g_can = 1
                bViewMess = True
                DirectCast(Ctl(form, "TimerHalfSEC"), Timers.Timer).Stop()
                DirectCast(Ctl(form, "TimerLog"), Timers.Timer).Stop()
                DirectCast(Ctl(form, "CheckBox_FiltrLOG"), CheckBox).Checked = True
                DirectCast(Ctl(form, "CheckBox_FiltrOBJ"), CheckBox).Checked = True
                For Each obj As Byte In {1, 5, &H80}     ' node 1's object event to all nodes
                    Dim m As New clsUSB_SysTec.tCanMsgStruct With {.m_dwID = &H2000000 Or (&HFF << 13) Or (1 << 5), .m_bFF = &H80, .m_bDLC = 3, .m_bData = {&HFF, obj, 1, 0, 0, 0, 0, 0}}
                    evCAN.StoreResvMess(1, m, 0)
                Next
                Dim logged As String = GetType(frmMain).GetField("LogStr", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)
                Assert.Equal({"FF 01 01"}, logged.Split({char_def}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) Mid(l, 13, 8)).ToArray)
            End Using
        Finally
            evCAN = events : StartForm = start : hwCAN = Nothing : bViewMess = False
        End Try
    End Sub

    ''' <summary>The CAN window: the speed and the protocol chosen for a channel are saved to TBus-5.0.xml and shown.</summary>
    <Fact>
    Public Sub CanWindow_SavesChosenSpeedAndProtocol()
        Dim dir As String = LoadDataCopy()
        Using gw As New Gateway, f As New frmCAN
            f.Show()
            f.CheckedListBox_CAN.SelectedIndex = 1
            f.Button_ChangeSPEED.PerformClick()
            f.ComboBox_SelectSPEED.SelectedIndex = 2
            f.Button_ChangeSPEED.PerformClick()
            f.Button_ChangePROTOCOL.PerformClick()
            f.ComboBox_SelectPROTOCOL.SelectedIndex = 1
            f.Button_ChangePROTOCOL.PerformClick()
            Assert.Equal({"500 kbit/s", "SAE J1939"}, {f.Label_SPEED.Text, f.Label_PROTOCOL.Text})
        End Using
        Dim can2 As XElement = XDocument.Load(IO.Path.Combine(dir, "TBus-5.0.xml"))...<CAN>.<Element>(1)
        Assert.Equal({"3", "2"}, {can2.<CAN_Speed>.Value, can2.<CAN_Protocol>.Value})
    End Sub

    ''' <summary>The node list's Properties ... opens frmNND for the chosen node.</summary>
    <Fact>
    Public Sub PropertiesOpensNodeWindow()
        LoadDataCopy()
        ReDim arrNNDopen(4, 255)
        Using gw As New Gateway, form As New frmMain
            DirectCast(Ctl(form, "ComboBox_SelCAN"), ComboBox).SelectedIndex = 0
            Dim nud As NumericUpDown = Ctl(form, "NumericUpDown_NND")
            nud.Minimum = 32 : nud.Value = 32
            GetType(frmMain).GetMethod("InitContextMenu_NND", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, Nothing)
            DirectCast(Ctl(form, "ContextMenu_NND"), ContextMenu).MenuItems(0).PerformClick()
            Dim w As frmNND = Application.OpenForms.OfType(Of frmNND).Single
            Assert.Contains("NND #20", w.Text)
            Assert.NotEqual(0, arrNNDopen(1, 32))
            w.Close()       ' its Closing handler drops its event handlers
        End Using
    End Sub

    Private Shared bootResult As String
    Private Shared Sub OnBootFinish(ByVal can As Byte, ByVal nnd As Byte, ByVal mess As String)
        bootResult = mess
    End Sub

    Private Shared ReadOnly App20Hex() As String = {":020000040801F1", ":1000000000000000415050200000000000000000EF",
            ":1000100020000000000000000000000000000000C0", ":1000200000000000000000000000000000000000D0", ":1000300000000000000000000000000000000000C0",
            ":1000400002041301010100600001086800010800BA", ":1000500000000000000000000000000000000000A0", ":10006000312E3032000000004261747465727931C3",
            ":10007000707172737475767778797A7B7C7D7E7F08", ":00000001FF"}

    ''' <summary>The CRIS folder (a data copy's, returned) holds app_20.hex; node &amp;H20 is in its boot loader.</summary>
    Private Shared Function PrepareNode20Image() As String
        Dim dir As String = LoadDataCopy()
        IO.File.WriteAllLines(IO.Path.Combine(dir, "app_20.hex"), App20Hex)
        xdoc.<Table>.<Element>.Single(Function(x) x.<Name>.Value = "Path_NND").<Value>.Value = dir     ' the CRIS folder
        g_can = 1
        arrCAN(1).arrNND(&H20).Name = "BOOT 1.0"
        Return dir
    End Function

    ''' <summary>Load all with node &amp;H20 listed, and its multi-load timer's first tick.</summary>
    Private Shared Sub StartLoadAll(ByVal gw As Gateway, ByVal form As frmMain)
        gw.Status(64)
        DirectCast(Ctl(form, "CheckedListBox_NND"), CheckedListBox).Items.Add("20 - Battery")
        GetType(frmMain).GetMethod("Button_LoadAllNND_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {Nothing, EventArgs.Empty})
        GetType(frmMain).GetMethod("TimerMultiLoadAPP_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The Boot tab's Load all flashes node &amp;H20 (already in its boot loader) from the CRIS
    ''' folder's app_20.hex, placed by TBus PROG 2 at &amp;H08010000: size, one page of 128 bytes in
    ''' 6-byte buffer frames, finish; the node's answers given by the gateway side.
    ''' </summary>
    <Fact>
    Public Sub LoadAllFlashesNodeFromCrisFolder()
        Dim dir As String = PrepareNode20Image()
        Const EXT As UInteger = &H40000000UI
        Dim comm As UInteger = EXT Or &H441FC0UI, buff As UInteger = EXT Or &H641FC0UI, node As UInteger = EXT Or &H5FC400UI
        bootResult = Nothing
        AddHandler evBoot_Finish, AddressOf OnBootFinish
        Try
            Using gw As New Gateway, form As New frmMain
                Dim main As IntPtr = SyraVik.My.MyProject.Forms.frmMain.Handle     ' clsBoot's timers tick on this thread, as in the program
                StartLoadAll(gw, form)
                Assert.Equal({comm, 8, 2, 0, 0, 0, &H80, 2, 0}, Head(gw.Read(), 8))   ' 128 bytes, pages of 512
                Assert.Equal({comm, &H83, 2, 0, 0, 0, 0, 0, &H80}, Head(gw.Read(), 8))
                gw.Send(Gateway.Frame(0, 1, node, &H83))
                For pos As Integer = 0 To 127 Step 6
                    Assert.Equal({buff, pos >> 8, pos And &HFF}, Head(gw.Read(), 2))
                Next
                gw.Send(Gateway.Frame(0, 1, node, &H83))
                Assert.Equal({comm, &H87, 2}, Head(gw.Read(), 2))                          ' finish
                gw.Send(Gateway.Frame(0, 1, node, &H87))
                Assert.Equal({comm, 0}, Head(gw.Read(), 1))                                ' disconnect
                For i As Integer = 1 To 20
                    If bootResult IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.StartsWith(BOOT_MESSAGE_RESULT_OK, bootResult)

                IO.File.WriteAllLines(IO.Path.Combine(dir, "app_03.hex"), App20Hex)     ' a node below 10: two digits in the name
                Dim bi As BOOT_INFO_STRUCT
                Assert.True(form.PrepareBootInfo(3, 1, bi))
                Assert.EndsWith("app_03.hex", bi.APP.pathHex)
            End Using
        Finally
            RemoveHandler evBoot_Finish, AddressOf OnBootFinish
        End Try
    End Sub

    ''' <summary>Load all: a node that answers a written page without its OK bit ends the load as an error.</summary>
    <Fact>
    Public Sub LoadAll_NodeRefusalIsReportedAsError()
        PrepareNode20Image()
        Dim comm As UInteger = &H40441FC0UI, node As UInteger = &H405FC400UI
        bootResult = Nothing
        AddHandler evBoot_Finish, AddressOf OnBootFinish
        Try
            Using gw As New Gateway, form As New frmMain
                Dim main As IntPtr = SyraVik.My.MyProject.Forms.frmMain.Handle
                StartLoadAll(gw, form)
                Assert.Equal(comm, Head(gw.Read(), 0)(0))       ' size
                Assert.Equal({comm, &H83}, Head(gw.Read(), 1))   ' page
                gw.Send(Gateway.Frame(0, 1, node, &H83))
                For pos As Integer = 0 To 127 Step 6
                    gw.Read()
                Next
                gw.Send(Gateway.Frame(0, 1, node, &H3))
                For i As Integer = 1 To 20
                    If bootResult IsNot Nothing Then Exit For
                    gw.Read(100)
                Next
                Assert.StartsWith(BOOT_MESSAGE_RESULT_BAD, bootResult)
            End Using
        Finally
            RemoveHandler evBoot_Finish, AddressOf OnBootFinish
        End Try
    End Sub

    ''' <summary>A frame's id and its first n data bytes.</summary>
    Private Shared Function Head(ByVal f() As Byte, ByVal n As Integer) As UInteger()
        Return {BitConverter.ToUInt32(f, 4)}.Concat(f.Skip(8).Take(n).Select(Function(b) CUInt(b))).ToArray
    End Function

    ''' <summary>
    ''' modBoot's Intel HEX reading: data records land at address + extended page - start address
    ''' (24-bit remap) and the image ends at the last byte written; a record beyond the image
    ''' buffer stops the load.
    ''' </summary>
    <Fact>
    Public Sub Rules_HexFileToImage()
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, ":020000040801F1" & vbLf & ":04001000AABBCCDDDE" & vbLf & ":020000040802F0" & vbLf & ":020000001122CB" & vbLf & ":00000001FF" & vbLf)
        Dim arr() As Byte = Nothing
        Assert.Equal(BOOT_MESSAGE_HEX_OPEN_OK, HEX_2_ARR(arr, file, &H8010000, True))
        Assert.Equal(&H10002, arr.Length)
        Assert.Equal(New Byte() {0, &HAA, &HBB, &HCC, &HDD, 0}, arr.Skip(&HF).Take(6).ToArray)
        Assert.Equal(New Byte() {&H11, &H22}, arr.Skip(&H10000).ToArray)

        IO.File.AppendAllText(file, ":020000040830C2" & vbLf & ":0100000033CC" & vbLf)     ' page &H0830: past the 1 MiB image buffer
        Assert.Equal(BOOT_MESSAGE_HEX_FILE_BIG, HEX_2_ARR(arr, file, &H8010000, True))
    End Sub

    ''' <summary>The parser: a frame with a bad CRC is skipped, one from another CAN port is not stored, one split over two reads is joined.</summary>
    <Fact>
    Public Sub Rules_ParserCrcAndPortFilter()
        g_can = 1
        infos.Clear()
        AddHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
        Try
            Using gw As New Gateway
                Dim bad() As Byte = Gateway.Frame(0, 8, &H40000000UI Or &H10000020UI, 1, 0, 0, 0, 0, 0, 0, 0)
                bad(0) = bad(0) Xor &H5AS
                Dim other() As Byte = Gateway.Frame(1, 8, &H40000000UI Or &H10000040UI, 2, 0, 0, 0, 0, 0, 0, 0)
                Dim good() As Byte = Gateway.Frame(0, 8, &H40000000UI Or &H10000060UI, 3, 0, 0, 0, 0, 0, 0, 0)
                gw.Send(bad.Concat(other).Concat(good).ToArray)
                Assert.Equal({"1/03/0 10000000:03-00-00-00-00-00-00-00"}, infos.ToArray)
                Dim split() As Byte = Gateway.Frame(0, 8, &H40000000UI Or &H10000060UI, 4, 0, 0, 0, 0, 0, 0, 0)
                gw.Send(split.Take(5).ToArray)
                gw.Send(split.Skip(5).ToArray)
                Assert.Equal("1/03/0 10000000:04-00-00-00-00-00-00-00", infos.Last)
            End Using
        Finally
            RemoveHandler evCAN.evSyraVik_MessInfo, AddressOf OnInfo
        End Try
    End Sub

    ''' <summary>The program holds its frames until a status answer reports free tx mailboxes.</summary>
    <Fact>
    Public Sub Rules_StatusAnswerGatesSends()
        g_can = 1
        Using gw As New Gateway
            gw.Status(0)
            hwCAN.SendCanMsg(1, &H123, 0, 1, New Byte() {&H77})
            Assert.Null(gw.Read(500))
            gw.Status(64)
            Dim f() As Byte = gw.Read()
            Assert.Equal(&H123UI, BitConverter.ToUInt32(f, 4))
            Assert.Equal(CByte(&H77), f(8))
        End Using
    End Sub

End Class
