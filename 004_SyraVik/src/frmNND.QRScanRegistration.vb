' Runs a UDP listener on a BackgroundWorker that keeps frmNND.Clients up to date from HI messages,
' drops any client silent for more than 15 seconds, and shows a SCAN payload when it comes from
' the device picked in the combo box, whose UUID is saved as QR_UUID in xdoc. The worker only
' reads, splits and files datagrams, then hands each split message to ProgressChanged, which logs
' it, refreshes the combo and calls getmessage on the UI thread. The rest drives node registration
' over CAN: btnRegister_Click or F6 sets InitAction and RegistrationState and starts
' TimerRegistration, whose ticks write the M/N and dates through tsmiMemu_Click, wait for the node
' to confirm each one, then write the CSV log and trigger INIT. gotoBoot and getoutofBoot send the
' CAN messages that the key handler labels GoToBOOT and GoToAPP, and checkRegistration decides
' when the registration controls are shown.
Partial Public Class frmNND
    Inherits System.Windows.Forms.Form

    '#############################################  test TCP/IP

#Region "Background listner"

    Private Sub BW_UDPListner_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BW_UDPListner.DoWork
        ' Do some time-consuming work on this thread.
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        ' Nothing in the loop sets loopExit, so the loop ends only through the cancellation check
        ' or an exception.
        Dim loopExit = False
        ' The socket is bound to frmNND.listenPort, which btnListen_Click sets from TextBox_Port
        ' before it starts the worker.
        Dim udpReceived As Net.Sockets.UdpClient = New Net.Sockets.UdpClient(frmNND.listenPort)
        Dim part As String()
        Dim IsthereinArray As Boolean = False
        Try

            '####################################################
            While loopExit = False
                ' The loop polls Available rather than blocking in Receive, so it comes back here
                ' on every pass and sees CancelAsync from the Stop button without waiting for a
                ' datagram.
                If BW_UDPListner.CancellationPending = True Then
                    e.Cancel = True
                    udpReceived.Close()

                    Exit While
                End If
                '####################################################
                '##### check is there something to read from the stack
                '####################################################
                If udpReceived.Available > 0 Then
                    ' Receive fills groupEP with the sender's endpoint, and ProgressChanged prints
                    ' that endpoint in the log line.
                    Dim dataread() As Byte = udpReceived.Receive(groupEP)

                    Dim strtmp As String = System.Text.Encoding.ASCII.GetString(dataread, 0, dataread.Length)
                    ' A HI datagram needs at least seven fields, because UUID, model and vendor
                    ' are read from parts 2, 4 and 6. Any other type needs five, because its
                    ' fields are read from parts 2 and 4.
                    part = strtmp.Split(":")
                    IsthereinArray = False
                    If part.Length >= 5 AndAlso (part(0) <> "HI" OrElse part.Length >= 7) Then
                        If part(0) = "HI" Then
                            Dim ii As Integer = 0


                            ' ii follows the loop position, so the indexed write on the next lines
                            ' updates the stored array element itself and not only the loop
                            ' variable.
                            For Each ff As STRUCT_client In frmNND.Clients
                                If ff.UUID = part(2) Then
                                    ff.LastMesDate = Now
                                    frmNND.Clients(ii).LastMesDate = Now
                                    IsthereinArray = True
                                End If
                                ii = ii + 1
                            Next

                            If IsthereinArray = False Then
                                ' The array grows by one with ReDim Preserve, and the new client
                                ' is filled in at the last index, Length - 1.
                                ReDim Preserve frmNND.Clients(frmNND.Clients.Length)
                                frmNND.Clients(frmNND.Clients.Length - 1).UUID = part(2)
                                frmNND.Clients(frmNND.Clients.Length - 1).MODEL = part(4)
                                frmNND.Clients(frmNND.Clients.Length - 1).VENDOR = part(6)

                                frmNND.Clients(frmNND.Clients.Length - 1).LastMesDate = DateTime.Now
                            End If

                        End If

                        '####################################################
                        '##### decode message
                        '####################################################
                        If part(0) = "SCAN" Then
                            Dim NAME As String = part(4)
                            Dim STR As Byte()
                            ' If part(4) is not valid Base64, STR is left as Nothing instead of
                            ' the exception leaving the listener loop.
                            Try
                                STR = Convert.FromBase64String(NAME)
                            Catch ex As FormatException
                                STR = Nothing
                            End Try
                        Else
                            Dim TSD As String = Now & ":" & Now.Millisecond & " - " & "From " & frmNND.groupEP.ToString & " : " & strtmp & vbCrLf
                        End If
                        ' The whole split array goes to ProgressChanged as UserState. It is raised
                        ' on the UI thread, where the RichTextBox and combo can be touched.
                        worker.ReportProgress(0, part)
                    End If
                End If

                '####################################################
                '##### manage clients
                '####################################################
                Dim _i As Integer = 0
                '####################################################
                '##### check for expired connection 15s
                '####################################################

                Dim ndata As DateTime = DateTime.Now

                ' For Each keeps walking the array it started with, while RemoveAt swaps
                ' frmNND.Clients for a shorter copy. _i therefore counts positions in the new
                ' array and stays put after a removal. For example, with three clients where only
                ' the middle one has expired, _i goes 0, then 1, stays 1 when that client is
                ' removed, and the third client is then checked at index 1.
                For Each ff As STRUCT_client In frmNND.Clients
                    If ndata.Subtract(ff.LastMesDate).TotalSeconds > 15 Then
                        ' Splitting "uuid::vendor::model DISCONNECTED" on ":" gives five fields:
                        ' uuid, empty, vendor, empty and "model DISCONNECTED". That fits the
                        ' non-HI branch of ProgressChanged, which prints fields 0, 2 and 4.
                        part = (ff.UUID & "::" & ff.VENDOR & "::" & ff.MODEL & " DISCONNECTED").Split(":")
                        Me.RemoveAt(frmNND.Clients, _i)
                        worker.ReportProgress(0, part)
                    Else
                        _i += 1
                    End If
                Next


            End While

        Catch ex As Exception
            ' Any exception ends the loop and the worker. The socket is then closed in Finally.
            MsgBox(ex.Message)
        Finally
            udpReceived.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Kept in step with ComboBox_SelectDevice.Items, so item n of the combo belongs to the UUID at
    ''' index n.
    ''' </summary>
    Private comboDeviceUUIDs As New List(Of String)

    Private Sub FillComboBox()
        ' The list is rebuilt only when the client count and the item count differ. A client whose
        ' UUID is Nothing is skipped, and that makes the counts differ again on every later call.
        If frmNND.Clients.Length <> ComboBox_SelectDevice.Items.Count Then
            ComboBox_SelectDevice.Items.Clear()
            comboDeviceUUIDs.Clear()
            For Each ff As STRUCT_client In frmNND.Clients
                ' In VB, comparing a String with Nothing treats Nothing as "", so clients with an
                ' empty UUID are skipped too.
                If ff.UUID <> Nothing Then
                    ComboBox_SelectDevice.Items.Add(ff.VENDOR & " " & ff.MODEL)
                    comboDeviceUUIDs.Add(ff.UUID)
                End If
            Next
        End If
    End Sub

    Private Sub btnListen_Click(sender As System.Object, e As System.EventArgs) Handles btnListen.Click
        ' The button caption doubles as the run state: "Start" means idle, and "STOP" means the
        ' worker was started.
        If btnListen.Text = "Start" Then
            frmNND.listenPort = TextBox_Port.Text

            ' With "Any", HostIP keeps whatever it already holds, for example IPAddress.Any set by
            ' Button_Default_Click. An IP that cannot be parsed shows a message and leaves the
            ' caption at "Start".
            If TextBox_IP.Text <> "Any" Then
                Try
                    frmNND.HostIP = System.Net.IPAddress.Parse(TextBox_IP.Text)
                Catch ex As Exception
                    MsgBox("error")
                    Exit Sub
                End Try
            End If

            Label_Status.Text = "Capturing ..."

            btnListen.Text = "STOP"
            RichTextBox1.AppendText("Start : " & Now & ":" & Now.Millisecond & " - " & "IP:" & frmNND.HostIP.ToString & vbCrLf)
            ' RunWorkerAsync throws while the worker is still busy, for example while it has not
            ' yet noticed an earlier cancel, so in that case the running loop simply carries on.
            If BW_UDPListner.IsBusy Then
            Else
                BW_UDPListner.RunWorkerAsync()
            End If

        Else
            btnListen.Text = "Start"
            Label_Status.Text = "Stopped"
            ' CancelAsync only sets CancellationPending. The worker leaves at its next pass
            ' through the loop check.
            BW_UDPListner.CancelAsync()
            BW_UDPListner.CancelAsync()
            RichTextBox1.AppendText("End : " & Now & ":" & Now.Millisecond & vbCrLf)
        End If


    End Sub

    Private Sub Button_Default_Click(sender As System.Object, e As System.EventArgs) Handles Button_Default.Click
        TextBox_IP.Text = "Any"
        frmNND.HostIP = System.Net.IPAddress.Any

    End Sub

    Private Sub TextBox_IP_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_IP.KeyPress
        ' Lets through only digits, "." and control keys such as Backspace. Any other typed key is
        ' marked handled and discarded.
        If Not Char.IsNumber(e.KeyChar) And e.KeyChar <> "." And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_Port_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Port.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
#End Region
    ''' <summary>
    ''' UserState is the String array built by the worker and is indexed late-bound. HI arrays print
    ''' fields 0, 2, 4 and 6, and all others, including the five-field disconnect arrays, print
    ''' fields 0, 2 and 4.
    ''' </summary>
    Private Sub BW_UDPListner_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BW_UDPListner.ProgressChanged

        ' While a cancel is pending, the log line is skipped, but the combo is still refreshed and
        ' SCAN handling still runs.
        If BW_UDPListner.CancellationPending = False Then
            If e.UserState(0) = "HI" Then
                RichTextBox1.AppendText(Now & ":" & Now.Millisecond & " - " & "From " & frmNND.groupEP.ToString & " : " & e.UserState(0).ToString & "::" & e.UserState(2).ToString & "::" & e.UserState(4).ToString & "::" & e.UserState(6).ToString & vbCrLf)
            Else
                RichTextBox1.AppendText(Now & ":" & Now.Millisecond & " - " & "From " & frmNND.groupEP.ToString & " : " & e.UserState(0).ToString & "::" & e.UserState(2).ToString & "::" & e.UserState(4).ToString & vbCrLf)
            End If

        End If

        ''SCAN:FFF:FC:9C
        FillComboBox()
        If e.UserState(0) = "SCAN" Then getmessage(e.UserState)
        Me.Update()


    End Sub

    ''' <summary>
    ''' Shows field 4 of a SCAN message only when its field 2 equals the QR_UUID value that
    ''' ComboBox_SelectDevice_SelectedIndexChanged stored in xdoc. Scans from other devices are
    ''' ignored.
    ''' </summary>
    Private Sub getmessage(ByVal strtmp As String())
        For Each lo As XElement In xdoc.Element("Table").Elements("Element")
            Select Case lo.Element("Name").Value
                Case "QR_UUID"
                    If strtmp(2) = lo.Element("Value").Value Then
                        MsgBox(strtmp(4))
                    End If
            End Select

        Next

    End Sub
    ''' <summary>
    ''' With lower bound 0, removing index 1 from [a,b,c,d] builds a three-element array, copies a,
    ''' then copies the two items after the index, giving [a,c,d]. A one-element array becomes an
    ''' empty one. Any index outside the bounds throws ArgumentOutOfRangeException, and arr is left
    ''' as it was.
    ''' </summary>
    Public Sub RemoveAt(Of T)(ByRef arr() As T, ByVal index As Integer)
        ' move items towards beginning of array,
        ' overwriting item to be removed
        Dim uBound As Integer = arr.GetUpperBound(0)
        Dim lBound As Integer = arr.GetLowerBound(0)
        Dim arrLen As Integer = uBound - lBound

        If index < lBound OrElse index > uBound Then
            Throw New _
            ArgumentOutOfRangeException( _
            String.Format("Index must be from " & lBound.ToString & " to " & _
            uBound.ToString & "."))
        Else
            ' create an array 1 element less than the 
            ' input array
            Dim outArr(arrLen - 1) As T
            ' copy the first part of the input array
            Array.Copy(arr, 0, outArr, 0, index)
            ' then copy the second part of the input array
            Array.Copy(arr, index + 1, outArr, index, _
            uBound - index)

            arr = outArr
        End If
    End Sub
    Private Sub ComboBox_SelectDevice_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_SelectDevice.SelectedIndexChanged
        ' The index is checked against comboDeviceUUIDs rather than Clients, because the combo
        ' items were built from that list.
        If frmNND.Clients.Length >= 1 AndAlso ComboBox_SelectDevice.SelectedIndex >= 0 AndAlso ComboBox_SelectDevice.SelectedIndex < comboDeviceUUIDs.Count Then
            For Each lo As XElement In xdoc.Element("Table").Elements("Element")
                Select Case lo.Element("Name").Value
                    Case "QR_UUID"
                        ' The combo index selects from the UUIDs captured when the list was
                        ' last filled.
                        lo.Element("Value").Value = comboDeviceUUIDs(ComboBox_SelectDevice.SelectedIndex)
                        ' The file is saved right away, so getmessage and later sessions see the
                        ' new QR_UUID.
                        xdoc.Save(xdocfilename)
                End Select

            Next


        End If

    End Sub

    Private Function Check_loading_file(ByVal nnd As Integer, ByVal filename As String) As Boolean
        ' The compared text is the two characters just before the last four of the name. For a
        ' name ending in "1A.hex" it is "1A". On a mismatch the user is asked, with nnd shown in
        ' upper-case hex, so 26 shows as "1A".
        If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(filename, 6), 2) = byteHEX(nnd) Then
            Return True
        Else
            If (MsgBox("Current NND is: " & Convert.ToString(nnd, 16).ToUpper & vbCrLf & "Are you sure want to load this fie: " & vbCrLf & filename, MsgBoxStyle.YesNo)) = vbYes Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reports whether the node has confirmed Date #1. The flag is cleared when TimerRegistration
    ''' starts the NeedDate1 step.
    ''' </summary>
    Private Function Check_controller_date() As Boolean
        If Date01updated = False Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub btnRegister_Click(sender As System.Object, e As System.EventArgs) Handles btnRegister.Click
        ' Index 0 of ComboBox_NND is refused as well as no selection. A complete M/N such as
        ' "0000-0000-0000-0000" is 16 digits plus 3 dashes, 19 characters in all.
        If ComboBox_NND.SelectedIndex <= 0 Then MsgBox("Please select new NND") : Exit Sub
        If TextBox_Login.Text = "" Then MsgBox("Please enter Login") : Exit Sub
        If mtbBootMN.Text.Length <> 19 Then MsgBox("Please enter valid M/N") : Exit Sub

        '############################### check in which app I am
        '############################### if I am in FLASH, go to BOOT
        If Microsoft.VisualBasic.Left(arrCAN(g_can).arrNND(mNND).Name, 5) <> "BOOT " Then
            ' A node whose name does not start with "BOOT " is first sent the boot request, and
            ' the timer then starts the M/N step without waiting.
            gotoBoot()

        End If


        InitAction = "Register"
        RegistrationState = "NeedMN"
        tickRegistratioCounter = 0
        ' Stop followed by Start restarts the interval, so the first NeedMN tick comes a full
        ' interval from now, even if the timer was already running.
        TimerRegistration.Enabled = True
        TimerRegistration.Stop()
        TimerRegistration.Start()
    End Sub
    Private Sub writeInitLog()
        '######################################################
        Dim strHeader As String
        Dim strDate As String

        ' One log per mCRIS value, kept next to the executable. The header is written only when
        ' the file is first created, and later rows are appended.
        Dim logPath As String = Application.StartupPath & "\log_" & mCRIS & ".csv"
        If Not System.IO.File.Exists(logPath) Then
            strHeader = "M/N|Serial number,Date #1,Date #2,NND old,NND new,Change date,Errors,Login"
            Using sw As New System.IO.StreamWriter(logPath)
                sw.WriteLine(strHeader)
            End Using
        End If

        ' The M/N "1234-5678-9012-3456" loses its dashes, then Remove(8, 8) and Remove(0, 8) split
        ' it into "12345678|90123456". That is followed by "-" and the node's SerialStr, then Date
        ' #1, Date #2, the old NND in hex, the new NND text, a timestamp, an empty Errors column
        ' and the login.
        strDate = mtbBootMN.Text.Replace("-", "").Remove(8, 8) & "|" & mtbBootMN.Text.Replace("-", "").Remove(0, 8) & "-" & arrCAN(mCAN).arrNND(mNND).SerialStr & "," & mtbBootDate01.Text & "," & mtbBootDate02.Text & "," & Convert.ToString(mNND, 16).ToUpper & "," & ComboBox_NND.Text & "," & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToLongTimeString & ",," & TextBox_Login.Text
        Using sw As New System.IO.StreamWriter(logPath, True)
            sw.WriteLine(strDate)
        End Using
        writeLoginToRegistry()
    End Sub

    ''' <summary>
    ''' Stores the login in the Active_login element of xdoc and saves xdocfilename. An empty login
    ''' leaves the stored value unchanged.
    ''' </summary>
    Private Sub writeLoginToRegistry()
        If TextBox_Login.Text <> "" Then
            For Each lo As XElement In xdoc.Element("Table").Elements("Element")
                Select Case lo.Element("Name").Value
                    Case "Active_login"
                        lo.Element("Value").Value = TextBox_Login.Text
                        xdoc.Save(xdocfilename)

                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' If no Active_login element exists, TextBox_Login keeps its current text.
    ''' </summary>
    Private Sub readLoginFromRegistry()
        For Each lo As XElement In xdoc.Element("Table").Elements("Element")
            Select Case lo.Element("Name").Value
                Case "Active_login"
                    TextBox_Login.Text = lo.Element("Value").Value
            End Select
        Next
    End Sub

    Private Sub checkRegistration(ByVal check As Boolean)

        ' Acts only when virtualNND is set and the current NND is 249 or lower. Otherwise the
        ' controls are left exactly as they are.
        If virtualNND = True AndAlso mNND <= 249 Then

            If check Then
                sendFakeDate1Messge()
            End If

            ' Not binds tighter than And, and And binds tighter than Or. The controls show when
            ' the node button offers INIT and either the M/N and Date #2 are both incomplete, or
            ' the M/N is drawn in a colour other than ControlText, as getLastMN leaves it in
            ' GrayText.
            If (Not mtbBootMN.Text.Length = 19 And Not mtbBootDate02.Text.Length = 8 Or mtbBootMN.ForeColor <> System.Drawing.Color.FromName("ControlText")) And btnBootEvent.Text.Contains("INIT") Then
                btnRegister.Visible = True
                btnGoBoot.Visible = True
                Label_login.Visible = True
                TextBox_Login.Visible = True
                If check Then
                    gotoBoot()
                End If

                getLastMN()
                getDate02()
            Else
                ' While needRegistration is set, the registration controls stay as they are and
                ' the node is not sent out of boot.
                If needRegistration Then Exit Sub
                btnRegister.Visible = False
                btnGoBoot.Visible = False
                Label_login.Visible = False
                TextBox_Login.Visible = False
                If check Then
                    getoutofBoot()
                End If
            End If
            ' Once the node has confirmed both Date #2 and the M/N, it is sent back to its
            ' application regardless of the branch above.
            If Date02updated And MNupdated Then
                getoutofBoot()

            End If


        End If

    End Sub
    Private Sub getLastMN()
        Dim fileName As String = Application.StartupPath & "\log_" & (mCRIS) & ".csv"
        If System.IO.File.Exists(fileName) Then
            Dim datafile As String() = System.IO.File.ReadAllLines(fileName)
            ' Only the last line is read. Its first column has the form
            ' "12345678|90123456-serial", as written by writeInitLog.
            Dim strEvent() As String = datafile(datafile.Length - 1).Split(",")

            If strEvent(0) <> Nothing Then
                ' Drops the last nine characters, which are the "-" and the serial when SerialStr
                ' is eight characters long. From "12345678|90123456-ABCDEFGH" this leaves
                ' "12345678|90123456".
                strEvent(0) = strEvent(0).Remove(strEvent(0).Length - 9, 9)
                ' The second half is increased by one and padded to eight digits, so "90123456"
                ' becomes "90123457". The proposed M/N is then "1234567890123457".
                mtbBootMN.Text = strEvent(0).Split("|")(0) & (Integer.Parse(strEvent(0).Split("|")(1)) + 1).ToString("00000000")

                mtbBootMN.ForeColor = System.Drawing.Color.FromName("GrayText")
                mtbBootMN.BackColor = System.Drawing.Color.FromName("Control")
            End If

        Else
            mtbBootMN.Text = "0000-0000-0000-0000"
        End If

        ' The proposed M/N is stored in xdoc without dashes and saved, whether it came from the
        ' log or is the all-zero default.
        For Each lo As XElement In xdoc.Element("Table").Elements("Element")
            Select Case lo.Element("Name").Value
                Case "M/N"
                    lo.Element("Value").Value = mtbBootMN.Text.Replace("-", "")
            End Select
        Next
        xdoc.Save(xdocfilename)

    End Sub

    Private Sub getDate01()
        Dim now As DateTime = DateTime.Now
        ' Gives two-digit day, month and year joined by dots, eight characters in all. That is the
        ' Date #2 length checkRegistration tests for.
        mtbBootDate01.Text = now.Day.ToString("00") & "." & now.Month.ToString("00") & "." & now.Year.ToString.Remove(0, 2)
    End Sub
    Private Sub getDate02()
        Dim now As DateTime = DateTime.Now
        mtbBootDate02.Text = now.Day.ToString("00") & "." & now.Month.ToString("00") & "." & now.Year.ToString.Remove(0, 2)
    End Sub
    Private Sub gotoBoot()
        ' Static keeps one eight-byte buffer across calls. Only byte 0 is set here.
        Static tmpCANdata() As Byte = New Byte(7) {}
        Dim _id As Integer
        ' Both flags are set on the node named by bootINFO before the request is sent.
        arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).ReturnAPP = True
        arrCAN(bootINFO.CAN).arrNND(bootINFO.NND).KeepBoot = True
        _id = set_ID(4186112, _ME, 255)
        ' receiver --> NND to switch
        ' CAN structure = [NNDnr],[N/A]

        tmpCANdata(0) = bootINFO.NND

        ' The payload byte is the number of the node that should switch, as the comment above
        ' describes.
        hwCAN.SendCanMsg(bootINFO.CAN, _id, 128, 1, tmpCANdata)
    End Sub
    Private Sub getoutofBoot()
        Static tmpCANdata() As Byte = New Byte(7) {}
        ' Fills the first two bytes of the static buffer, and the send passes a length of 2.
        tmpCANdata(0) = 135
        tmpCANdata(1) = 2
        hwCAN.SendCanMsg(g_can, g_id_obj(4194304, bootINFO.NND, _ME, 0), 128, 2, tmpCANdata)
    End Sub

    ''' <summary>
    ''' Puts the current Date #1 text in Tag with no prefix, locks the box and passes it to
    ''' tsmiMemu_Click with a Nothing EventArgs. The setNew methods below differ only in the "01=",
    ''' "02=" or "MN=" prefix on Tag.
    ''' </summary>
    Private Sub sendFakeDate1Messge()
        Dim E As New EventArgs
        E = Nothing
        With mtbBootDate01
            .Tag = .Text
            .ReadOnly = True
            tsmiMemu_Click(mtbBootDate01, E)
        End With

    End Sub
    Private Sub setNewDate1()
        Dim E As New EventArgs
        E = Nothing
        With mtbBootDate01
            .Tag = "01=" & .Text
            .ReadOnly = True
            tsmiMemu_Click(mtbBootDate01, E)
        End With
    End Sub
    Private Sub setNewDate2()
        Dim E As New EventArgs
        E = Nothing
        With mtbBootDate02
            .Tag = "02=" & .Text
            .ReadOnly = True
            tsmiMemu_Click(mtbBootDate02, E)
        End With
    End Sub

    Private Sub setNewMN()
        Dim E As New EventArgs
        E = Nothing
        With mtbBootMN
            .Tag = "MN=" & .Text
            .ReadOnly = True
            tsmiMemu_Click(mtbBootMN, E)
        End With
    End Sub

    ''' <summary>
    ''' Calls the double-click and mouse-down handlers directly with a Nothing EventArgs. The M/N is
    ''' set to GrayText both before and after, whatever those handlers change.
    ''' </summary>
    Private Sub AllowAllUpdate()

        Dim E As New EventArgs
        E = Nothing
        ''Delete D.2
        mtbBootALL_DoubleClick(mtbBootDate02, E)

        ''Allow M/N
        mtbBootMN.ForeColor = System.Drawing.Color.FromName("GrayText")
        mtbBootALL_DoubleClick(mtbBootMN, E)
        mtbBootMN.ReadOnly = True
        mtbBootMN.Tag = mtbBootMN.Text
        mtbBootALL_MouseDown(mtbBootMN, E)
        mtbBootMN.ForeColor = System.Drawing.Color.FromName("GrayText")
        mtbBootMN.BackColor = System.Drawing.Color.FromName("Control")


    End Sub

    Private Sub btnGoBoot_Click(sender As System.Object, e As System.EventArgs) Handles btnGoBoot.Click
        Me.gotoBoot()

    End Sub

    Private Sub TabControl_NND_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TabControl_NND.KeyDown
        '############################### If I am in BOOT (and check shift key)
        If (btnRegister.Visible = True) Then
            Select Case e.KeyCode
                Case Keys.F7
                    btnRegister_Click(New Object, New System.EventArgs)
                Case Keys.F8
                    ' Prefixing "&H" makes VB's string-to-Byte conversion read the item as hex, so
                    ' "1A" loads NND 26.
                    If ComboBox_NND.SelectedItem IsNot Nothing Then loadNND(("&H" & ComboBox_NND.SelectedItem.ToString))
                Case Keys.F9 '' GoToBOOT
                    gotoBoot()
                Case Keys.F10 '' GoToAPP
                    getoutofBoot()

            End Select

            If My.Computer.Keyboard.ShiftKeyDown Then
                Select Case e.KeyCode
                    Case Keys.A '' GoToAPP
                        getoutofBoot()
                    Case Keys.B '' GoToBOOT
                        gotoBoot()
                    Case Keys.R
                        btnRegister_Click(New Object, New System.EventArgs)
                    Case Keys.L
                        If ComboBox_NND.SelectedItem IsNot Nothing Then loadNND(("&H" & ComboBox_NND.SelectedItem.ToString))

                End Select
            End If
        Else
            ' F6 starts the Date #1 then INIT sequence only on NND 255 and only while the
            ' registration controls are hidden.
            If mNND = 255 Then ''Broadcast address
                '########################## New Node or NM001

                Select Case e.KeyCode
                    Case Keys.F6
                        InitAction = "INIT"
                        RegistrationState = "NeedDate1"
                        TimerRegistration.Enabled = True
                        TimerRegistration.Stop()
                        TimerRegistration.Start()

                End Select

            End If

        End If


    End Sub

    Private Sub loadNND(ByVal _nnd As Byte)
        Dim tmpBootINFO As BOOT_INFO_STRUCT
        tmpBootINFO = New BOOT_INFO_STRUCT
        ' Nothing is flashed unless PrepareBootInfo succeeds. CAN, NND and the CRC flag are set
        ' after it fills the structure.
        If StartForm.PrepareBootInfo(_nnd, g_can, tmpBootINFO) = True Then
            tmpBootINFO.CAN = g_can
            tmpBootINFO.NND = _nnd
            tmpBootINFO.APP.crc = True

            ' A node that is already booting is not sent a second update.
            If arrCAN(g_can).arrNND(_nnd).isBooting = False Then
                BOOT_ARM_UpdateAPP(tmpBootINFO, enumBootMethod._DirectFlash)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Drives registration (InitAction "Register": the M/N, then Date #2, then the log and the
    ''' INIT of the new NND) and INIT on NND 255 (InitAction "INIT": Date #1, then the INIT). On the
    ''' first tick of a step the value is written to the node; the step is done when the node
    ''' reports it back (evCAN_MessInfo_UPDATE sets MNupdated, Date01updated, Date02updated).
    ''' A step that is not reported within TICKS_REGISTRATION ticks ends the registration.
    ''' </summary>
    Private Sub TimerRegistration_Tick(sender As Object, e As EventArgs) Handles TimerRegistration.Tick
        tickRegistratioCounter += 1
        Select Case RegistrationState
            Case "NeedMN"
                ' Each step writes its value only on tick 1. The flag is cleared first, so only a
                ' confirmation that arrives after the write can finish the step.
                If tickRegistratioCounter = 1 Then MNupdated = False : setNewMN()
                ' The counter is reset so that the Date #2 step also begins at tick 1 and gets its
                ' own full timeout.
                If MNupdated Then RegistrationState = "NeedDate2" : tickRegistratioCounter = 0
            Case "NeedDate2"
                If tickRegistratioCounter = 1 Then Date02updated = False : getDate02() : setNewDate2()
                If Date02updated Then RegistrationState = ""
            Case "NeedDate1"
                If tickRegistratioCounter = 1 Then Date01updated = False : getDate01() : setNewDate1()
                If Date01updated Then RegistrationState = ""
        End Select
        If RegistrationState = "" Then
            TimerRegistration.Stop() : tickRegistratioCounter = 0
            ' Only the "Register" action is logged. The "INIT" action from F6 skips the log and
            ' the login save.
            If InitAction = "Register" Then writeInitLog()
            InitAction = ""
            ' INIT of the node: a new NND for a node in BOOT, BOOT_NND_Init otherwise.
            If btnBootEvent.Text.Contains("INIT") Then btnBootEvent_Click(btnBootEvent, EventArgs.Empty)
        ElseIf tickRegistratioCounter > TICKS_REGISTRATION Then
            TimerRegistration.Stop() : tickRegistratioCounter = 0
            ' A step fails on its 101st tick without confirmation. The time this takes depends on
            ' the timer's Interval.
            THREAD_ToolStripStatusLabel_NND_Text(InitAction & ": no answer (" & RegistrationState & ")")
            InitAction = "" : RegistrationState = ""
        End If
    End Sub
    ''' <summary>
    ''' The number of ticks a single step may wait for the node's confirmation.
    ''' </summary>
    Private Const TICKS_REGISTRATION As Integer = 100

End Class
