' Shows one CAN message in a small tool window that works in one of two modes, chosen by the
' sending flag. In monitor mode it buffers every logged frame with a millisecond stamp. A timer
' then drains that buffer, keeps only frames that match its channel and ID, and shows their count,
' latest data and an averaged period. In send mode the user edits channel, ID, data and period;
' the start button normalises those fields, builds the frame ID and byte array, and starts a timer
' that transmits the frame on each tick. Both modes pack their settings into Tag, and the window
' snaps to nearby windows when moved. Option Compare Text makes the string comparisons with =
' below ignore case.
Option Compare Text

Public Class frmSendMessage
    ''' <summary>
    ''' Holds one message's settings plus the timer that drives it. In monitor mode, count and
    ''' period hold the running frame count and the last stamp, and the copies parsed by
    ''' strTomesstruct reuse the same fields.
    ''' </summary>
    Private Structure canmes
        Dim can As Integer
        Dim id As UInt32
        Dim idstr As String
        Dim idSAE As String
        Dim dlc As Integer
        Dim data() As Byte
        Dim datastr As String
        Dim period As Integer
        Dim count As Integer
        Dim time As Date
        Dim timer As Timer
        Dim gate As Boolean
        Dim gate2 As Boolean
        Dim gw2prior As Integer
        Dim canprotocol As Boolean
        Sub sendmessontimer()
            ' Passes the channel, ID, dlc and the 8-byte array as mess_init left them, with the
            ' fixed &H80 as third argument.
            hwCAN.SendCanMsg(can, id, &H80, dlc, data)
        End Sub
    End Structure
    Private strPrepareToMove As String = "group"
    Private strReady As String = "ready"
    Private posofready As Point
    Private sizeofready As Size
    ''' <summary>
    ''' Buffer of log lines that EventLogMessage appends to and GetMessageFromLog drains; both touch
    ''' it only inside SyncLock on LogStrLock.
    ''' </summary>
    Private LogStr As String = ""
    Private ReadOnly LogStrLock As New Object
    Private border_if_need As Integer = 0
    ''' <summary>
    ''' Field separator used when the settings are packed into Tag.
    ''' </summary>
    Private splitchar As Char = "\"
    ''' <summary>
    ''' Size limit for the period average; the trimming rule in GetMessageFromLog lets the list
    ''' reach periodcount+1 = 6 intervals.
    ''' </summary>
    Private periodcount As Integer = 5
    Private mesperiod As Double
    Private periodlist As New List(Of Double)()
    Private periodarr() As Integer
    Private sending As Boolean
    Private periodsumm As Integer = 0

    ''' <summary>
    ''' mess is this form's message and timer; messtmp is scratch for each parsed log line.
    ''' </summary>
    Private mess, messtmp As canmes

    Public Sub New(ByVal _can As String, ByVal _id As String, ByVal _data As String, ByVal _period As String, ByVal _info As String, _
                   ByVal _gateway As Boolean, ByVal _protocol As Boolean, ByVal _gateway2 As Boolean, ByVal _gw2prior As String, ByVal _sending As Boolean, Optional ByVal _visible As Boolean = True)


        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Me.SuspendLayout()
        Me.Visible = _visible
        TextBoxCAN.Text = _can
        TextBoxID.Text = _id
        TextBoxPeriod.Text = _period
        mtbData.Text = _data
        ' Setting Checked here can raise CheckBoxGateway_CheckedChanged, but mess.can is still 0,
        ' so no ID swap happens yet.
        CheckBoxGateway.Checked = _gateway
        CheckBoxSyraVikProtocol.Checked = _protocol
        CheckBoxGateway2.Checked = _gateway2
        ComboBoxGW2Priority.Text = _gw2prior
        ' Falls back to the first priority so that SelectedItem is set when Tag is built at the
        ' end of the constructor.
        If ComboBoxGW2Priority.Text.Length < 1 Then
            ComboBoxGW2Priority.SelectedIndex = 0
        End If
        ' The status strip and title hold "id|info"; beginfixdata and the Tag builders read the
        ' info back as the second piece after splitting on "|".
        TSSL1.Text = _id + "|" + _info
        Me.Text = _id + "|" + _info

        mess.timer = New Timer

        sending = _sending
        ' Monitor mode: listen to the CAN log, poll it every 500 ms or at the interval frmMessages
        ' announces, and lock every editable field.
        If Not _sending Then
            AddHandler evCAN.evLogMessage, AddressOf EventLogMessage
            AddHandler frmMessages.intervalchanged, AddressOf changePeriod
            AddHandler mess.timer.Tick, Sub()
                                            GetMessageFromLog()
                                        End Sub
            mess.timer.Interval = 500

            mess.idstr = TextBoxID.Text
            ' The SAE form of the ID defaults to the raw ID and is replaced only if FindSAEID
            ' finds a matching entry.
            mess.idSAE = mess.idstr
            FindSAEID()

            ' CInt throws if the channel text is not numeric.
            mess.can = CInt(TextBoxCAN.Text)
            mess.timer.Enabled = True
            mess.timer.Start()
            mess.count = 0
            mess.period = 0

            TextBoxCount.Visible = True
            lblCount.Visible = True


            btnStartStop.Visible = False
            btnStartStop.Enabled = False
            TextBoxCAN.ReadOnly = True
            TextBoxID.ReadOnly = True
            TextBoxPeriod.ReadOnly = True
            TextBoxCount.ReadOnly = True
            mtbData.ReadOnly = True
            CheckBoxGateway2.Visible = False
            ComboBoxGW2Priority.Visible = False
            lblGW2Priority.Visible = False
            CheckBoxGateway.Text = "Convert ID to SAE"

            CheckBoxSyraVikProtocol.Enabled = False
            CheckBoxGateway2.Enabled = False
            CheckBoxSyraVikProtocol.Visible = False
            CheckBoxGateway.Width = 113

            ' ID conversion is offered only on channel 2, matching the check in
            ' CheckBoxGateway_CheckedChanged.
            If mess.can = 2 Then
                CheckBoxGateway.Enabled = True
            Else
                CheckBoxGateway.Enabled = False
            End If
        End If
        Me.ResumeLayout(False)

        ' Packs ten settings into Tag, separated by backslashes: channel, ID, data, period, info,
        ' gateway, protocol, sending, gateway2, priority. Here sending comes before gateway2,
        ' while the constructor takes them in the other order.
        Me.Tag = TextBoxCAN.Text + splitchar + TextBoxID.Text + splitchar + mtbData.Text + splitchar + TextBoxPeriod.Text + splitchar + TSSL1.Text.Split("|")(1) + splitchar + CheckBoxGateway.Checked.ToString + splitchar + CheckBoxSyraVikProtocol.Checked.ToString + splitchar + sending.ToString + splitchar + CheckBoxGateway2.Checked.ToString + splitchar + ComboBoxGW2Priority.SelectedItem.ToString
    End Sub

    ''' <summary>
    ''' Applies the poll interval announced by frmMessages; this is subscribed only in monitor mode.
    ''' </summary>
    Private Sub changePeriod(_interval As Integer)
        mess.timer.Interval = _interval
    End Sub

    Private Sub EventLogMessage(_str As String)
        SyncLock LogStrLock
            Dim stamp As Date = Date.Now
            ' Appends the line with a five-digit stamp of milliseconds within the current minute,
            ' then a char_def separator; 7 s 45 ms gives "07045". strTomesstruct reads these last
            ' five characters as the stamp.
            LogStr += _str + " " + (stamp.Second * 1000 + stamp.Millisecond).ToString("D5") + char_def
        End SyncLock
    End Sub


    Private Sub GetMessageFromLog()
        If Not bDispose Then
            Dim LogarStr() As String
            SyncLock LogStrLock
                ' Exit Sub inside SyncLock still releases the lock. The buffer is swapped out
                ' under the lock, so parsing runs without holding it.
                If LogStr = "" Then Exit Sub
                LogarStr = Split(LogStr, char_def)
                LogStr = ""
            End SyncLock
            ' The buffer ends with char_def, so Split leaves an empty last element, and looping to
            ' UBound-1 skips it; two lines give three elements and two iterations.
            Dim Length As Integer = UBound(LogarStr)
            For i As Integer = 0 To Length - 1
                messtmp = strTomesstruct(LogarStr(i))
                ' Matches on ID text and channel; under Option Compare Text the ID match ignores
                ' case.
                If messtmp.idstr = mess.idstr And messtmp.can = mess.can Then
                    periodsumm = 0
                    mess.count = mess.count + messtmp.count
                    TextBoxCount.Text = mess.count.ToString
                    mtbData.Text = messtmp.datastr
                    mesperiod = messtmp.period - mess.period
                    mess.period = messtmp.period
                    ' mess.count equals 1 only on the first match, when the previous stamp is
                    ' still the initial 0, so that frame only seeds the stamp and adds no
                    ' interval.
                    If mess.count = messtmp.count Then Continue For

                    ' Stamps wrap every minute: 59900 followed by 00100 gives -59800, and adding
                    ' 60000 gives 200 ms. Gaps of a minute or more cannot be told apart.
                    If mesperiod < 0 Then mesperiod += 60000

                    ' Drops the oldest interval only once the list holds more than periodcount, so
                    ' after the Add it holds up to six.
                    If periodlist.Count > periodcount Then
                        periodlist.RemoveAt(0)
                    End If
                    periodlist.Add(mesperiod)

                    ' periodsumm was reset to 0 for this frame, so it sums only the current
                    ' window; intervals 100, 102 and 98 average to 100.
                    For Each value As Double In periodlist
                        periodsumm += value
                    Next
                    mesperiod = periodsumm / periodlist.Count

                    TextBoxPeriod.Text = mesperiod.ToString("F0")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Parses one log line by fixed columns. Character 39 is the channel digit, characters 2–9 are
    ''' the eight hex ID digits, 13–35 are the 23-character data text, and the last five are the
    ''' stamp added by EventLogMessage. count is set to 1 so the caller can add it to its total.
    ''' </summary>
    Private Function strTomesstruct(_str As String) As canmes
        Dim MesStruct As New canmes
        Dim divide As Boolean
        MesStruct.can = CByte(Mid(_str, 39, 1))

        ' Find node.
        For Each node As XElement In xdocDB.Element("Table").Element("CAN").Elements("Element")
            ' The first CAN element with this channel decides whether the ID is shifted; with no
            ' match, divide stays False.
            If MesStruct.can.ToString = node.<ID_CAN>.Value Then
                divide = CBool(node.<CAN_byProtocol>.Value)
                Exit For
            End If
        Next
        If divide = True Then
            ' Shifts the 32-bit ID right by three bits and rewrites it in upper-case hex without
            ' leading zeros, so 000000F8 becomes 1F.
            MesStruct.idstr = Convert.ToString((Convert.ToUInt32(Mid(_str, 2, 8), 16) >> 3), 16).ToUpper
        Else
            MesStruct.idstr = Mid(_str, 2, 8)
        End If

        MesStruct.datastr = Mid(_str, 13, 23)
        MesStruct.period = CInt(Microsoft.VisualBasic.Right(_str, 5))
        MesStruct.time = Date.Now

        MesStruct.count = 1
        Return MesStruct
    End Function

    ''' <summary>
    ''' Turns the edited fields into the frame to send. It relies on endfixdata having already
    ''' normalised mtbData and set mess.dlc, and on beginfixdata having made the period a positive
    ''' integer.
    ''' </summary>
    Private Sub mess_init()
        mess.can = CInt(TextBoxCAN.Text)
        mess.gate = CheckBoxGateway.Checked
        mess.gate2 = CheckBoxGateway2.Checked
        mess.gw2prior = CInt(Microsoft.VisualBasic.Left(ComboBoxGW2Priority.Text, 1))
        mess.canprotocol = CheckBoxSyraVikProtocol.Checked
        mess.id = System.Convert.ToUInt32(TextBoxID.Text, 16)

        If mess.gate = True Then
            ' Gateway mode puts the 16-bit value from ChangeID in the upper half and the fixed
            ' &HFDE0 in the lower half; &H1234 gives &H1234FDE0.
            Dim ID As UInt16 = SyraVik_J1939.ChangeID(mess.id)
            Dim PGN As UInt16 = &HFDE0
            mess.id = ((CUInt(ID) << 16) Or CUInt(PGN))
        End If

        If mess.gate2 = True Then
            ' And binds tighter than Or, so the low 24 ID bits get bit 0 set and move up four
            ' bits, with priority+4 in bits 28 and above; priority 1 and ID &HABCDEF give
            ' &H5ABCDEF0. Checking gateway2 also turns on the protocol box, so the next step then
            ' shifts this right by three.
            mess.id = CUInt(((mess.gw2prior + 4) << 28) Or (((1 Or mess.id And &HFFFFFF) << 1) << 3))
        End If

        If mess.canprotocol = True Then
            mess.id = mess.id >> 3
        End If

        Dim data As String = mtbData.Text

        ' A 16-character string from finddlc passes through unchanged; any other length loses its
        ' spaces and is left-padded with underscores to 16.
        If data.Length <> 16 Then
            data = data.Replace(" ", "")
        End If
        For i As Integer = data.Length To 7 * 2 + 1
            data = data.Insert(0, "_")
        Next
        Array.Resize(mess.data, 8)

        Dim J As Integer = 0
        ' Copies the last dlc byte pairs of the right-aligned string into data from index 0. With
        ' dlc 2 and "____________1A2B", data(0)=&H1A and data(1)=&H2B; dlc 0 copies nothing.
        For i As Integer = 8 - mess.dlc To 7 Step +1
            mess.data(J) = Convert.ToByte(Mid(data, i * 2 + 1, 2), 16)
            J += 1
        Next

        mess.timer.Dispose()
        mess.timer = New Timer
        mess.timer.Interval = Convert.ToInt32(TextBoxPeriod.Text)
        ' AddressOf on a structure member binds to a boxed copy of mess made at this point. Every
        ' field must therefore be set before this line, and later changes to mess do not reach the
        ' running timer.
        AddHandler mess.timer.Tick, AddressOf mess.sendmessontimer

        ' Rebuilds Tag in the same order as the constructor, but takes the priority from the combo
        ' text.
        Me.Tag = TextBoxCAN.Text + splitchar + TextBoxID.Text + splitchar + mtbData.Text + splitchar + TextBoxPeriod.Text + splitchar + TSSL1.Text.Split("|")(1) + splitchar + CheckBoxGateway.Checked.ToString + splitchar + CheckBoxSyraVikProtocol.Checked.ToString + splitchar + sending.ToString + splitchar + CheckBoxGateway2.Checked.ToString + splitchar + ComboBoxGW2Priority.Text
    End Sub

    Private Sub frmSendMessage_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub ChB_OnTop_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_OnTop.CheckedChanged
        If ChB_OnTop.Checked Then
            ChB_OnTop.Text = ChrW(&HA4)
        Else
            ChB_OnTop.Text = ChrW(&H2F)
        End If
        Me.TopMost = sender.Checked
    End Sub

    Private Sub ChB_Transparent_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_Transparent.CheckedChanged
        If ChB_Transparent.Checked Then
            Opacity = appOpacity
        Else
            Opacity = 1
        End If
    End Sub

    Private Sub ChB_AutoClose_CheckedChanged(sender As Object, e As EventArgs) Handles ChB_AutoClose.CheckedChanged
        ' In send mode, toggling this box presses the start/stop button, so each change starts or
        ' stops transmission; its red colour marks a running sender.
        If sending = True Then
            btnStartStop_Click(sender, e)
        End If
    End Sub

    Private Sub btnStartStop_Click(sender As Object, e As EventArgs) Handles btnStartStop.Click
        ' The button caption doubles as the state: ">" means stopped.
        If btnStartStop.Text = ">" Then

            ' Order matters: beginfixdata fills defaults, endfixdata pads the data and sets dlc
            ' through finddlc, and mess_init then reads both.
            beginfixdata()
            endfixdata()
            mess_init()

            mess.timer.Enabled = True
            mess.timer.Start()

            btnStartStop.Text = "||"
            TextBoxCAN.ReadOnly = True
            TextBoxID.ReadOnly = True
            TextBoxPeriod.ReadOnly = True
            mtbData.ReadOnly = True
            CheckBoxGateway.Enabled = False
            CheckBoxSyraVikProtocol.Enabled = False
            CheckBoxGateway2.Enabled = False
            ComboBoxGW2Priority.Enabled = False
            ChB_AutoClose.ForeColor = Color.Red
        Else
            btnStartStop.Text = ">"
            mess.timer.Stop()
            mess.timer.Enabled = False
            TextBoxCAN.ReadOnly = False
            TextBoxID.ReadOnly = False
            TextBoxPeriod.ReadOnly = False
            mtbData.ReadOnly = False

            ' Re-enables the options under the same exclusion the check-box handlers keep: a
            ' checked gateway box disables gateway2, a checked gateway2 box disables gateway, and
            ' the priority list follows gateway2.
            If CheckBoxGateway2.CheckState = CheckState.Unchecked Then
                CheckBoxGateway.Enabled = True
            Else
                CheckBoxGateway.Enabled = False
                ComboBoxGW2Priority.Enabled = True
            End If

            CheckBoxSyraVikProtocol.Enabled = True

            If CheckBoxGateway.CheckState = CheckState.Unchecked Then
                CheckBoxGateway2.Enabled = True
            Else
                CheckBoxGateway2.Enabled = False
            End If
            ChB_AutoClose.ForeColor = Color.DarkGray
        End If
    End Sub

    ''' <summary>
    ''' Unsubscribes from the shared events so the closed form is no longer called, and disposes the
    ''' timer, which stops it ticking.
    ''' </summary>
    Private Sub frmSendMessage_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler evCAN.evLogMessage, AddressOf EventLogMessage
        If Not sending Then RemoveHandler frmMessages.intervalchanged, AddressOf changePeriod
        mess.timer.Dispose()
    End Sub

    ''' <summary>
    ''' Filters keys per box. The channel box takes 1–4, the ID box takes hex digits, the data box
    ''' takes hex digits and "_", and the period box takes digits. Control keys always pass, and ID
    ''' and data input is upper-cased.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                          Handles TextBoxID.KeyPress, TextBoxCAN.KeyPress, TextBoxPeriod.KeyPress, mtbData.KeyPress
        ' http://qaru.site/questions/404544/what-is-the-reliable-way-to-detect-whether-combobox-text-changed-by-user-vb-dot-net
        ' http://qaru.site/questions/49882/changing-the-case-of-characters-in-a-textbox-in-vbnet-a-la-format-as-you-type

        Dim letters As String = "abcdefABCDEF"
        Dim databox As String = "abcdefABCDEF_"
        Dim can As String = "1234"

        Select Case sender.Name
            Case "TextBoxCAN"

                If (can.Contains(e.KeyChar) = False) And Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If

            Case "TextBoxID"
                If Char.IsNumber(e.KeyChar) = False And (letters.Contains(e.KeyChar) = False) And Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If

                e.KeyChar = e.KeyChar.ToString.ToUpper
            Case "TextBoxPeriod"
                If Char.IsNumber(e.KeyChar) = False And Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If

            Case "mtbData"
                If Char.IsNumber(e.KeyChar) = False And (databox.Contains(e.KeyChar) = False) And Not Char.IsControl(e.KeyChar) Then
                    e.KeyChar = ""
                    e.Handled = True
                End If

                e.KeyChar = e.KeyChar.ToString.ToUpper
        End Select
    End Sub

    ''' <summary>
    ''' Defaults for empty fields: channel 1, id FFFFFFFF, period 100 ms (also when not a positive number). The title keeps the info
    ''' text after "|".
    ''' </summary>
    Private Sub beginfixdata()
        If TextBoxCAN.Text = "" Then
            TextBoxCAN.Text = "1"
        End If
        If TextBoxID.Text = "" Then
            TextBoxID.Text = "FFFFFFFF"
        End If

        Dim periodval As Integer
        If Not Integer.TryParse(TextBoxPeriod.Text, periodval) OrElse periodval <= 0 Then
            TextBoxPeriod.Text = "100"
        End If

        ' Only the text between the first and second "|" survives as the info part; the ID part is
        ' replaced with the current ID.
        Dim messarr() As String = TSSL1.Text.Split("|")
        messarr(0) = TextBoxID.Text
        TSSL1.Text = messarr(0) + "|" + messarr(1)
        Me.Text = TSSL1.Text
    End Sub

    ''' <summary>
    ''' Strips spaces and right-pads with underscores to 16 characters, so "1A 2B" becomes "1A2B"
    ''' plus twelve underscores; finddlc then right-aligns it.
    ''' </summary>
    Private Sub endfixdata()
        Dim data As String = mtbData.Text
        data = data.Replace(" ", "")
        If data.Length <> 16 Then
            For i As Integer = data.Length To 16 - 1
                data += "_"
            Next
        End If
        finddlc(data)
        mtbData.Text = data
    End Sub

    ''' <summary>
    ''' Right-aligns the data digits and sets mess.dlc. Underscores are counted and rounded down to
    ''' even, giving dlc = (16-count)/2, and then all other characters are packed after count
    ''' underscores. An odd digit count gets a leading zero: "1A2" plus 13 underscores gives count
    ''' 12, dlc 2 and "____________01A2".
    ''' </summary>
    Private Sub finddlc(ByRef data As String)
        Dim datastr As String = ""
        Dim datadlc As String = ""

        Dim count As Integer = data.Count(Function(x As Char) x = "_")

        If count Mod 2 <> 0 Then count -= 1
        mess.dlc = (16 - count) / 2

        For i As Integer = 1 To count
            datastr = datastr + "_"
        Next


        Dim i0 As Integer = 0
        Do
            ' Reads exactly 16 characters, so data must be at least that long, which endfixdata
            ' ensures.
            If data(i0) <> "_" Then
                datastr = datastr + data(i0)
                datadlc = datadlc + data(i0)
            End If
            i0 = i0 + 1
        Loop While i0 <= 16 - 1

        data = datastr
        datastr = ""

        ' The string is shorter than 16 only when the digit count was odd.
        If data.Length < 16 Then
            For i As Integer = 1 To count
                datastr = datastr + "_"
            Next
            datastr = datastr + "0" + datadlc
            data = datastr
        End If

    End Sub

    Private Sub CheckBoxGateway_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxGateway.CheckedChanged
        ' In monitor mode on channel 2, the box swaps the shown ID between its raw and SAE forms.
        ' mess.idstr is untouched, so log filtering still uses the raw ID.
        If sending = False And mess.can = 2 Then
            TextBoxID.Text = ConvertID(TextBoxID.Text)
        End If

        ' Gateway and gateway2 exclude each other.
        If CheckBoxGateway.CheckState <> CheckState.Unchecked Then
            CheckBoxGateway2.Enabled = False
            CheckBoxGateway2.CheckState = CheckState.Unchecked
        Else
            CheckBoxGateway2.Enabled = True
        End If
    End Sub

    Private Sub CheckBoxSyraVikProtocol_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSyraVikProtocol.CheckedChanged
    End Sub

    ''' <summary>
    ''' The raw ID (compared ignoring case) maps to the SAE form, and anything else maps back to
    ''' raw. With no SAE entry both forms are the same, so nothing changes.
    ''' </summary>
    Private Function ConvertID(ByVal ID As String) As String
        If ID = mess.idstr Then
            ID = mess.idSAE
        Else
            ID = mess.idstr
        End If
        Return ID
    End Function

    Private Sub FindSAEID()
        ' The first Message element whose SyraVik_ID equals the ID text wins; the comparison
        ' ignores case.
        For Each node As XElement In xdocMessDB.Element("Table").Element("Message").Elements("Element")
            If node.<SyraVik_ID>.Value.ToString = TextBoxID.Text Then
                mess.idSAE = node.<SAE_ID>.Value.ToString
                Exit For
            End If
        Next
    End Sub

    Private Sub CheckBoxGateway2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxGateway2.CheckedChanged
        ' Gateway2 needs a priority, clears gateway and forces the protocol box on; unchecking it
        ' leaves the protocol box as it is.
        If CheckBoxGateway2.CheckState <> CheckState.Unchecked Then
            ComboBoxGW2Priority.Enabled = True
            ComboBoxGW2Priority.SelectedIndex = 0
            CheckBoxGateway.Enabled = False
            CheckBoxGateway.CheckState = CheckState.Unchecked
            CheckBoxSyraVikProtocol.CheckState = CheckState.Checked
        Else
            ComboBoxGW2Priority.Enabled = False
            CheckBoxGateway.Enabled = True
        End If
    End Sub

    Private Sub CheckBoxGW2ICAN_CheckedChanged(sender As Object, e As EventArgs)

    End Sub



#Region "MagnetFormSize"

    ''' <summary>
    ''' Tries every open frmOBJ and frmSendMessage window, this one included, as the anchor and
    ''' stops at the first one that snaps.
    ''' </summary>
    Private Sub frmSendMessage_Move(sender As Object, e As EventArgs) Handles Me.Move
        For Each _form As Form In Application.OpenForms
            If _form.Name = "frmOBJ" Or _form.Name = "frmSendMessage" Then

                posofready = _form.Location
                sizeofready = _form.Size
                If frmPulling() Then Exit For

            End If
        Next
    End Sub

    ''' <summary>
    ''' Without a ready object, the anchor falls back to the empty point (0,0).
    ''' </summary>
    Private Sub frmSendMessage_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If READY_OBJECT_EXIST Then
            For Each _form As Form In Application.OpenForms
                If _form.Name = "frmOBJ" Then
                    If _form.Tag = strReady Then 'if InitializeComponents have been called
                        posofready = _form.Location
                        sizeofready = _form.Size
                    End If
                End If
            Next

        Else : posofready = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Snaps the form below, above, left or right of the anchor when its aligned edge is within 15
    ''' px on both axes. With the anchor at (100,100) sized 300×200 and border 0, a form at
    ''' (110,305) has X within 85–115 and Y within 285–315, so it moves to (100,300).
    ''' </summary>
    Private Function frmPulling() As Boolean
        Dim rad As Integer = 15
        If (Me.Location.X > (posofready.X - rad)) And (Me.Location.X < (posofready.X + rad)) And (Me.Location.Y > (posofready.Y + sizeofready.Height + border_if_need * 2 - rad)) And (Me.Location.Y < (posofready.Y + sizeofready.Height + rad)) Then
            Me.Location = New Point(posofready.X, posofready.Y + sizeofready.Height + border_if_need * 2)
            Return True
        ElseIf (Me.Location.X > (posofready.X - rad)) And (Me.Location.X < (posofready.X + rad)) And (Me.Location.Y < (posofready.Y - Me.Height - border_if_need * 2 + rad)) And (Me.Location.Y > (posofready.Y - Me.Height - rad)) Then
            Me.Location = New Point(posofready.X, posofready.Y - Me.Height - border_if_need * 2)
            Return True
        ElseIf (Me.Location.X < (posofready.X - Me.Width - border_if_need * 2 + rad)) And (Me.Location.X > (posofready.X - Me.Width - rad)) And (Me.Location.Y > (posofready.Y - rad)) And (Me.Location.Y < (posofready.Y + rad)) Then
            Me.Location = New Point(posofready.X - Me.Width - border_if_need * 2, posofready.Y)
            Return True
        ElseIf (Me.Location.X > (posofready.X + sizeofready.Width + border_if_need * 2 - rad)) And (Me.Location.X < (posofready.X + sizeofready.Width + rad)) And (Me.Location.Y > (posofready.Y - rad)) And (Me.Location.Y < (posofready.Y + rad)) Then
            Me.Location = New Point(posofready.X + sizeofready.Width + border_if_need * 2, posofready.Y)
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class
'EOF
