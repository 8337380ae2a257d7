Imports System.Windows.Forms
Imports System.Xml.Linq
Imports System.IO
Imports Xunit

''' <summary>The node window (frmNND) and its services, one test a job, then the rules.</summary>
Public Class NodeWindowTests

    ''' <summary>Common tab: the mark, edited with the two-press button, is saved to TBus-5.0.xml.</summary>
    <Fact>
    Public Sub Common_MarkIsSavedToDatabase()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = n.Open(&H20)
            f.TabControl_NND.SelectedTab = f.TabPage_Common
            f.Button_NND_Mark.PerformClick()
            f.TextBox_NND_Mark.Text = "Pack A"
            f.Button_NND_Mark.PerformClick()

            Dim el = n.DB().Element("Table").Element("NND").Elements("Element").First(Function(x) x.Element("NND_Number").Value = "32")
            Assert.Equal("Pack A", el.Element("NND_Mark").Value)
            Assert.Contains("[Pack A]", f.Text)
        End Using
        ' Node 37 has no record, and its MCU gets a second program (PROG 4, the last).
        Using n As New NodeFixture
            Dim prog As New XElement(SyraVik.modStartUp.xdocDB.Root.Element("PROG").Elements().ElementAt(1))
            prog.Element("ID_PROG").Value = "4"
            SyraVik.modStartUp.xdocDB.Root.Element("PROG").Add(prog)
            Dim f As SyraVik.frmNND = n.Open(&H25)
            f.TabControl_NND.SelectedTab = f.TabPage_Common
            f.Button_ChangeMCU.PerformClick()
            f.ComboBox_SelectMSU.Text = "STM32F4xxxG"
            f.Button_ChangeMCU.PerformClick()
            f.Button_NND_Discription.PerformClick()
            f.TextBox_NND_Discription.Text = "Spare"
            f.Button_NND_Discription.PerformClick()
            Dim row = Function() n.DB().Element("Table").Element("NND").Elements("Element").First(Function(x) x.Element("NND_Number").Value = "37")
            Assert.Equal({"2", "2", "Spare"}, {row().Element("NND_MCU").Value, row().Element("NND_PROG")?.Value, row().Element("NND_Remark")?.Value})
            ' With the picker open, the program steps to the next PROG row, to the last one too.
            f.Button_ChangeMCU.PerformClick()
            n.Call("Button_ChangePROG_Click", f.Button_ChangePROG, EventArgs.Empty)
            n.Call("Button_ChangePROG_Click", f.Button_ChangePROG, EventArgs.Empty)
            Assert.Equal("4", row().Element("NND_PROG").Value)
        End Using
    End Sub

    ''' <summary>
    ''' BOOT tab: the masked field's Update writes the M/N to the node over its boot loader
    ''' (BOOT_NND_WriteTarget): request, the node's OK, the page of 16 characters, OK, disconnect.
    ''' </summary>
    <Fact>
    Public Sub Boot_UpdateWritesMNOverBootLoader()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = n.Open(&H20)
            f.tsmiMemu.Tag = "MN=1111-2222-0000-0042"
            f.tsmiMemu.PerformClick()

            ' To node 20 from the program (FE): command &H400000, buffer &H600000.
            Assert.Equal(New Byte() {&H82, 12, 0, 0, 0, 0, 0, 16}, n.WaitSent(&H441FC0))
            n.Send(&H5FC400, &H82)
            Dim page As New List(Of Byte)
            For i As Integer = 1 To 3
                page.AddRange(n.WaitSent(&H641FC0).Skip(2))
            Next
            Assert.Equal("1111222200000042", Text.Encoding.ASCII.GetString(page.ToArray()))
            n.Send(&H5FC400, &H80)
            Assert.Equal(New Byte() {0}, n.WaitSent(&H441FC0))
            NodeFixture.Pump(300)
            Assert.StartsWith(SyraVik.modBoot.BOOT_MESSAGE_RESULT_OK, f.ToolStripStatusLabel_NND.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Registration (btnRegister, then TimerRegistration): the M/N is written and awaited, then
    ''' Date #2; when the node has reported both the registration ends. A node that does not
    ''' answer ends it after the timer's tick limit.
    ''' </summary>
    <Fact>
    Public Sub Registration_StepsUntilNodeReportsOrTimesOut()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = Register(n)
            n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Assert.Equal(12, n.WaitSent(&H441FC0)(1))           ' M/N missing: written (target _BootMID)
            n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Assert.Equal("NeedMN", n.Field("RegistrationState"))

            n.Send(&H10022402, AscW("0"), AscW("0"), AscW("0"), AscW("0"), AscW("0"), AscW("0"), AscW("4"), AscW("2"))
            WaitTrue(n, "MNupdated")
            n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Assert.Equal("NeedDate2", n.Field("RegistrationState"))  ' date missing
            SyraVik.modStartUp.arrCAN(1).arrNND(&H20).isBooting = False
            n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Assert.Equal(13, n.WaitSent(&H441FC0)(1))           ' Date #2 written (target _BootDate)

            n.Send(&H10042402, AscW("0"), AscW("1"), AscW("."), AscW("0"), AscW("2"), AscW("."), AscW("2"), AscW("6"))
            WaitTrue(n, "Date02updated")
            n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Assert.Equal("", n.Field("RegistrationState"))       ' done
            Assert.Equal("", n.Field("InitAction"))
            Dim log As String = Application.StartupPath & "\log_1.csv"
            Assert.Contains("11112222|00000042-12345678", IO.File.ReadAllText(log))
            IO.File.Delete(log)
        End Using
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = Register(n)
            For i As Integer = 0 To 100
                n.Call("TimerRegistration_Tick", Nothing, EventArgs.Empty)
            Next
            Assert.Equal("", n.Field("RegistrationState"))       ' timeout
            Assert.Equal("Register: no answer (NeedMN)", f.ToolStripStatusLabel_NND.Text)
        End Using
    End Sub

    Private Shared Sub WaitTrue(ByVal n As NodeFixture, ByVal flag As String)
        Dim t0 As DateTime = Now
        Do : NodeFixture.Pump(20) : Loop Until CBool(n.Field(flag)) OrElse (Now - t0).TotalSeconds > 5
    End Sub

    Private Shared Function Register(ByVal n As NodeFixture) As SyraVik.frmNND
        Dim f As SyraVik.frmNND = n.Open(&H20)
        f.ComboBox_CRIS.SelectedIndex = 0
        f.ComboBox_NND.SelectedIndex = 1
        f.TextBox_Login.Text = "op"
        f.mtbBootMN.Text = "1111-2222-0000-0042"
        n.Call("btnRegister_Click", Nothing, EventArgs.Empty)
        f.TimerRegistration.Stop()
        Return f
    End Function

    ''' <summary>
    ''' ISP tab (a CC01 node): ISP on selects the chip in ISP mode (the node answers its Atmel boot
    ''' version), which enables ERASE; ERASE erases the chip (ISP_CHIP_ERASE, answer OK). A hex file
    ''' is then flashed from the address of its data.
    ''' </summary>
    <Fact>
    Public Sub Isp_OnThenEraseChip()
        Using n As New NodeFixture
            n.Replies(&H20) = New Byte() {4, 1}
            n.Replies(&H24) = New Byte() {0}
            Dim f As SyraVik.frmNND = n.Open(&H40)
            ' The main window's current node, the one Go_ModeISP switches.
            SyraVik.modCC01.g_XAF.NND = &H40 : SyraVik.modCC01.g_XAF.CRIS = 2
            f.TabControl_NND.SelectedTab = f.TabPage_ISP
            f.CheckBox_ISP_ON.Checked = True
            Assert.Equal(New Byte() {&H40}, n.WaitSent(&H20))
            Assert.True(f.Button_MCU_ERASE.Enabled)
            f.Button_MCU_ERASE.PerformClick()
            Assert.Equal(New Byte() {0, &HFF}, n.WaitSent(&H24))
            Assert.False(SyraVik.modCAN.bTimeOut)

            n.Replies(&H21) = New Byte() {0}
            n.Replies(&H22) = New Byte() {0}
            Dim hex As String = IO.Path.GetTempFileName()
            IO.File.WriteAllLines(hex, {":020000040000FA", ":10010000000102030405060708090A0B0C0D0E0F77", ":00000001FF"})
            SyraVik.modCC01.HEX_2_FLASH(SyraVik.modCAN.TypeFlash._FLASH, hex)
            Assert.Equal(New Byte() {0, 1, 0, 1, &HF}, n.WaitSent(&H21))     ' flash 0100-010F
            Assert.False(SyraVik.modCAN.bTimeOut)
        End Using
    End Sub

    ''' <summary>
    ''' Remote tab (HW note "Remote"): the module connects to TCP 10003 and the program asks in turn
    ''' for its info, NV-RAM pages 0-3 and file masks, shows name, version, LAN and GSM settings and
    ''' file types; a file type lists that directory.
    ''' </summary>
    <Fact>
    Public Sub Remote_ModuleConnectsShowsSettingsAndDirectory()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = n.Open(&H23)
            Using m As New RemoteModulePlayer
                m.Send(SyraVik.FS_COMM.CONNECT, 0, 0, Text.Encoding.ASCII.GetBytes("SV:0000000100000002"))
                Assert.Equal(SyraVik.FS_COMM.INFO_ALL, CType(m.Receive().Item1, SyraVik.FS_COMM))
                m.Send(SyraVik.FS_COMM.INFO_ALL, 0, 0, Text.Encoding.ASCII.GetBytes("Modem".PadRight(16, Chr(0)) & "1.02" & "0001"))
                For page As Integer = 0 To 3
                    Assert.Equal(8 + page, CInt(m.Receive().Item1))
                    Dim nv(511) As Byte
                    If page = 0 Then
                        nv(&H80) = 127 : nv(&H83) = 1
                        Text.Encoding.ASCII.GetBytes("MODEM-1").CopyTo(nv, &HA0)
                        Text.Encoding.ASCII.GetBytes("INTERNET.APN+70001112233").CopyTo(nv, &H104)     ' a full 12-byte GSM name, then the phone number
                    End If
                    m.Send(CByte(8 + page), 0, 0, nv)
                Next
                Assert.Equal(SyraVik.FS_COMM.ALL_FILE_MASK, CType(m.Receive().Item1, SyraVik.FS_COMM))
                m.Send(SyraVik.FS_COMM.ALL_FILE_MASK, 0, 0, Text.Encoding.ASCII.GetBytes("*.LOG/RD;*.BIN/WR" & Chr(0)))
                NodeFixture.Pump(300)

                Dim tab As SyraVik.tabSockFiles = f.TabPage_Remote
                Assert.Contains("Modem", tab.gbFiles.Text)
                Assert.Equal("MODEM-1", tab.tbName.Text)
                Assert.Equal("127.0.0.1", tab.dgvLAN.Item(1, 0).Value)
                Assert.Equal("INTERNET.APN", tab.dgvGSM.Item(1, 0).Value)
                Assert.Equal(New Object() {"LOG", "BIN"}, tab.cbFiles.Items.Cast(Of Object)().ToArray())

                ' A file type asks for its directory; the answer (names, then sizes) is listed.
                tab.cbFiles.SelectedIndex = 0
                Dim req = m.Receive()
                Assert.Equal(SyraVik.FS_COMM.DIR_FILE_MASK, CType(req.Item1, SyraVik.FS_COMM))
                Assert.Equal("*.LOG", Text.Encoding.ASCII.GetString(req.Item4))
                m.Send(SyraVik.FS_COMM.DIR_FILE_MASK, 0, 2, {1, 0, 0, 0, 10, 0, 0, 0, 0, 8, 0, 0, 100, 0, 0, 0})
                Dim t0 As DateTime = Now
                Do Until tab.lvFiles.Items.Count = 2 OrElse (Now - t0).TotalSeconds > 5
                    NodeFixture.Pump(20)
                Loop
                Assert.Equal("0000000A.LOG", tab.lvFiles.Items(0).SubItems(1).Text)
                Assert.Equal(2048, CInt(tab.lvFiles.Items(1).Tag))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' FS_HEAD framing both ways: the program's frame is the head (pd = FS_RS), the data, FS_RS and
    ''' a padding FS_RS to an even length; a module frame whose end marker is wrong is dropped and
    ''' the frame after it is read, also when it comes in two parts; a module that goes away and
    ''' connects again is served.
    ''' </summary>
    <Fact>
    Public Sub Remote_FramingAndBadMarker()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = n.Open(&H23)
            Using m As New RemoteModulePlayer
                Dim bad() As Byte = RemoteModulePlayer.Frame(SyraVik.FS_COMM.CONNECT, 0, 0, Text.Encoding.ASCII.GetBytes("SV:1111111122222222"))
                bad(bad.Length - 1) = 0
                Dim good() As Byte = RemoteModulePlayer.Frame(SyraVik.FS_COMM.CONNECT, 0, 0, Text.Encoding.ASCII.GetBytes("SV:0000000100000002"))
                Dim both() As Byte = bad.Concat(good).ToArray()
                m.Client.GetStream().Write(both, 0, bad.Length + 5)
                NodeFixture.Pump(300)
                m.Client.GetStream().Write(both, bad.Length + 5, good.Length - 5)

                Assert.Equal(New Byte() {&H7C, 0, 3, 1, 0, 0, 0, 0, 0, 0, &H7C, &H7C}, m.ReceiveRaw(12))
                Assert.Equal("00000001-00000002", f.TabPage_Remote.gbFiles.Text)
            End Using
            Using m As New RemoteModulePlayer
                m.Send(SyraVik.FS_COMM.CONNECT, 0, 0, Text.Encoding.ASCII.GetBytes("SV:0000000100000002"))
                Assert.Equal(SyraVik.FS_COMM.INFO_ALL, CType(m.Receive().Item1, SyraVik.FS_COMM))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' QRScan tab (NND 255): listening on the typed UDP port, a HI datagram registers a scanner in
    ''' the device combo, a malformed one is dropped; the chosen scanner is saved as QR_UUID and
    ''' its SCAN datagram shows its message, another scanner's does not.
    ''' </summary>
    <Fact>
    Public Sub QRScan_RegistersScannerAndShowsItsScan()
        Using n As New NodeFixture, udp As New Net.Sockets.UdpClient
            Dim f As SyraVik.frmNND = n.Open(&HFF, "FFFFFFFF")
            Dim probe As New Net.Sockets.UdpClient(0)
            Dim port As Integer = CType(probe.Client.LocalEndPoint, Net.IPEndPoint).Port
            probe.Close()
            f.TabControl_NND.SelectedTab = f.TabPageQRScan
            f.TextBox_Port.Text = CStr(port)
            f.btnListen.PerformClick()
            Dim send = Sub(d As String)
                           Dim b() As Byte = Text.Encoding.ASCII.GetBytes(d)
                           udp.Send(b, b.Length, "127.0.0.1", port)
                           NodeFixture.Pump(300)
                       End Sub
            ' A scanner says HI again and again (the listener may not be bound yet).
            For i As Integer = 1 To 20
                send("HI:1:SC-01:2:Model9:3:Acme")
                If f.ComboBox_SelectDevice.Items.Count > 0 Then Exit For
            Next
            send("HI:1:SC-02:2")                                  ' malformed: no vendor
            Assert.Equal(New Object() {"Acme Model9"}, f.ComboBox_SelectDevice.Items.Cast(Of Object)().ToArray())

            f.ComboBox_SelectDevice.SelectedIndex = 0
            Assert.Contains("<Value>SC-01</Value>", IO.File.ReadAllText(IO.Path.Combine(n.Folder, "Registry.xml")))

            ' The message box of a scan: closed as soon as it shows.
            Dim boxes As Integer = 0
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If fm.GetType().Name.Contains("MessageBox") Then boxes += 1 : fm.Close()
                                   Next
                               End Sub
            t.Start()
            send("SCAN:1:SC-09:2:other")
            send("SCAN:1:SC-01:2:hello")
            NodeFixture.Pump(500)
            t.Stop()
            Assert.Equal(1, boxes)
            f.btnListen.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Files tab (HW note "File") over CAN streams: the drive list at load (drive, types, size,
    ''' free, quote), then a type's directory.
    ''' </summary>
    <Fact>
    Public Sub Files_DriveTypesAndDirectory()
        Using n As New NodeFixture
            ' Requests to node 24 from the program (FE, channel 15); answers from node 24 (CRIS 1) to
            ' the program carry the code Or &H10.
            Dim req = Function(code As Integer) (code << 21) + (&H24 << 13) + (&HFE << 5) + 30
            Dim ans = Function(code As Integer) ((code Or &H10) << 21) + (&HFE << 13) + (&H24 << 5) + 2
            Dim f As SyraVik.frmNND = n.Open(&H24)
            Assert.Equal(New Byte() {0}, n.WaitSent(req(&H20)))
            n.Send(ans(&H20), 0, 1, AscW("C"), 4, 16, 0, 3, 0)
            Assert.NotNull(n.WaitSent(req(&H21)))
            For Each part As String In {"*.LOG", "/RD;*", ".BIN/", "WR" & Chr(0) & "  "}
                n.Send(ans(&H21), New Byte() {0, 1, 0}.Concat(Text.Encoding.ASCII.GetBytes(part)).ToArray())
            Next
            Assert.NotNull(n.WaitSent(req(&H23)))
            n.Send(ans(&H23), 0, 1, 0, 1, 0, 0, 1, 0)                  ' page 256, size 65536
            Assert.NotNull(n.WaitSent(req(&H24)))
            n.Send(ans(&H24), 0, 1, 2, 0, 0, 0, 1, 0)                  ' 2 files, 65536 free
            Assert.NotNull(n.WaitSent(req(&H25)))
            n.Send(ans(&H25), 0, 1)
            NodeFixture.Pump(300)

            Dim tab As SyraVik.tabSyraVikFiles = f.TabPage_Files
            Assert.Equal(New Object() {"C:\"}, tab.cbDrives.Items.Cast(Of Object)().ToArray())
            tab.cbDrives.SelectedIndex = 0
            Assert.Equal(New Object() {"*.LOG", "*.BIN"}, tab.cbFiles.Items.Cast(Of Object)().ToArray())
            Assert.Equal("v.3 size=64Kb free=64Kb ... 2 files", tab.labInfo.Text)

            tab.cbFiles.SelectedIndex = 0
            Dim mask As New List(Of Byte)
            For i As Integer = 1 To 2
                mask.AddRange(n.WaitSent(req(&H2C)).Skip(3))
            Next
            Assert.Equal("C:\*.LOG" & Chr(0), Text.Encoding.ASCII.GetString(mask.ToArray()))
            n.Send(ans(&H2C), &H12, 0, 0, 0, 0, 8, 0, 0)               ' 00000012.LOG, 2048 bytes
            n.Send(ans(&H2C), 0)
            NodeFixture.Pump(300)
            Assert.Equal("00000012.LOG", tab.lvFiles.Items(0).SubItems(1).Text)
            Assert.Equal("2048", tab.lvFiles.Items(0).SubItems(2).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Window options: transparent and on top; a disconnect alarm (DID 1) from the node closes the
    ''' window unless "no auto close" is checked.
    ''' </summary>
    <Fact>
    Public Sub WindowOptions_TransparentOnTopAndAutoClose()
        Using n As New NodeFixture
            Dim f As SyraVik.frmNND = n.Open(&H20)
            f.ChB_Transparent.Checked = True
            f.ChB_OnTop.Checked = True
            Assert.Equal(SyraVik.modStartUp.appOpacity, f.Opacity)
            Assert.True(f.TopMost)

            f.ChB_AutoClose.Checked = True
            n.Send(&H4402, 1, 0)
            NodeFixture.Pump(300)
            Assert.False(f.IsDisposed)
            f.ChB_AutoClose.Checked = False
            n.Send(&H4402, 1, 0)
            NodeFixture.Pump(300)
            Assert.True(f.IsDisposed)
        End Using
    End Sub

End Class
