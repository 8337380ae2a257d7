' Implements a left-edge auto-hiding main form, its View menu, two demo actions and a
' boot-programming button. Two timers hand control back and forth through the shared ModeAH state.
' Timer_MouseWatch reveals the form from HIDE and counts TOD_VARIABLE down in SHOW, then switches
' to HIDING and starts Timer_AutoHide. Timer_AutoHide slides the form left until it parks, then
' returns to HIDE. The tick handlers are wired to the timers' Elapsed events only while auto-hide
' is on. Each auto-hide setting chosen from the menu is written into xdoc and saved to
' xdocfilename at once.
Imports System.Xml.Linq
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Timers
Imports System.IO.Ports
Imports<xmlns:ns="ui.xsd">
Imports<xmlns:srv="services.xsd">
Imports SyraVik.osmc

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Timer_MouseWatch polls the mouse every 50 ms. When hidden it watches for the pointer at the left
    ''' screen edge. When shown it counts down the delay and hands off to Timer_AutoHide once it
    ''' runs out.
    ''' </summary>
    Private Sub Timer_MouseWatch_Tick(source As Object, e As ElapsedEventArgs)
        ' The interval is reset on every tick, so an interval set elsewhere lasts only until the
        ' next tick runs.
        Timer_MouseWatch.Interval = 50
        Select Case ModeAH
            Case ModeAutoHide.HIDE
                ' Only X is tested, so touching the left edge at any height reveals the form. The
                ' 3-pixel strip left visible when parked lies inside this zone.
                If (Control.MousePosition.X <= 2) Then
                    Me.Left = 0
                    ModeAH = ModeAutoHide.SHOW
                    Timer_MouseWatch.Stop()
                    ' Stop followed by Start restarts the interval countdown from now.
                    Timer_MouseWatch.Start()
                End If

                Timer_MouseWatch.Stop()
                Timer_MouseWatch.Start()

            Case ModeAutoHide.SHOW
                ' The countdown drops only on ticks where the pointer is right of the form. For
                ' example, with TOD_CONST of 1000, twenty such ticks bring it to 0. The test below
                ' checks for exact equality, so the hide starts on the tick that lands on 0.
                TOD_VARIABLE -= 50
                ' Only X is compared, and Left is 0 here, so any pointer horizontally over the
                ' form refills the full delay.
                If (Control.MousePosition.X < Me.Width) Then
                    TOD_VARIABLE = TOD_CONST
                    Timer_MouseWatch.Stop()
                    Timer_MouseWatch.Start()
                End If

                If TOD_VARIABLE = 0 Then
                    ModeAH = ModeAutoHide.HIDING
                    ' Both timers run after this hand-off. Timer_MouseWatch has no case for
                    ' HIDING, so its ticks do nothing until Timer_AutoHide sets SHOW or HIDE.
                    ' TOD_VARIABLE is refilled so the next SHOW period starts with the full delay.
                    Timer_MouseWatch.Stop()
                    Timer_AutoHide.Start()
                    Timer_MouseWatch.Start()
                    TOD_VARIABLE = TOD_CONST

                Else
                    Timer_MouseWatch.Stop()
                    Timer_MouseWatch.Start()

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Slides the panel left by SpeedOfHD pixels every 7 ms while HIDING. In HIDE it stops itself
    ''' and gives control back to Timer_MouseWatch.
    ''' </summary>
    Private Sub Timer_AutoHide_Tick(source As Object, e As ElapsedEventArgs)
        Select Case ModeAH
            Case ModeAutoHide.HIDING
                ' The interval is reapplied on each sliding tick, so a change to TIME_AUTOHIDING
                ' takes effect on the next step.
                Timer_AutoHide.Interval = TIME_AUTOHIDING
                Me.Left -= SpeedOfHD
                ' Reverses the slide when the pointer is left of the form's current right edge.
                ' For example, Width 200 and Left -60 put the edge at 140, so X 100 snaps the form
                ' back to 0. It then returns to SHOW, where this timer keeps ticking with no
                ' matching case.
                If (Control.MousePosition.X <= (Me.Left + Me.Width)) Then
                    Me.Left = 0
                    ModeAH = ModeAutoHide.SHOW
                    Timer_AutoHide.Stop()
                    Timer_AutoHide.Start()
                End If

                ' The form counts as hidden once at most 2 pixels would remain on screen. This
                ' check runs after the reveal above, which leaves Left at 0, so it cannot park a
                ' form just brought back if that form is wider than 2 pixels.
                If ((Me.Width + Me.Left) <= 2) Then
                    Timer_AutoHide.Stop()
                    ' Parks the panel with 3 pixels visible. For example, Width 200 gives Left
                    ' -197, which leaves the strip Timer_MouseWatch watches for.
                    Me.Left = -Me.Width + 3
                    ModeAH = ModeAutoHide.HIDE
                    Timer_MouseWatch.Start()
                End If

            Case ModeAutoHide.HIDE
                Timer_AutoHide.Stop()
                Timer_MouseWatch.Start()


        End Select
    End Sub


    ''' <summary>
    ''' Builds View with AutoHide On/Off and AutoHide Settings, which holds Time of delay and Speed
    ''' of hiding, each with Fastest, Fast, Normal and Slow. MenuItem_Delay_Click and
    ''' MenuItem_Speed_Click choose their case by these captions, so changing a caption changes
    ''' which case runs.
    ''' </summary>
    Private Sub MainMenu_Initialize() ' Note: The menu control items and properties are automatically named MainMenu1 and MyMainMenu in designer 

        Me.SuspendLayout()           'This line should occur before the code that adds menu items to the control. This suspends the menu layout logic.
        MyMainMenu = MainMenu1
        MyMainMenu.MenuItems.AddRange(New MenuItem() {MenuItem_View})            'Add main drop down menu items to the main menu
        MenuItem_View.Index = 0
        MenuItem_View.MenuItems.AddRange(New MenuItem() {MenuItem_AutoHideOnOff, MenuItem_AutoHideSettings})   'Add first-level sub items to the first drop down menu item
        MenuItem_View.Text = "View"
        MenuItem_AutoHideOnOff.Text = "AutoHide On/Off"
        ' This sets only the tick mark. The timer handlers are attached by AutoHide_OnOff, not
        ' here.
        MenuItem_AutoHideOnOff.Checked = True

        MenuItem_AutoHideSettings.MenuItems.AddRange(New MenuItem() {MenuItem_Delay, MenuItem_Speed}) 'Second Level
        MenuItem_AutoHideSettings.Text = "AutoHide Settings"
        '--Delay---
        MenuItem_Delay.Index = 0
        MenuItem_Delay.MenuItems.AddRange(New MenuItem() {MenuItem_DelayFastest, MenuItem_DelayFast, MenuItem_DelayNormal, MenuItem_DelaySlow})
        MenuItem_Delay.Text = "Time of delay"
        '
        MenuItem_DelayFastest.Index = 0
        MenuItem_DelayFastest.Text = "Fastest"

        MenuItem_DelayFast.Index = 1
        MenuItem_DelayFast.Text = "Fast"

        MenuItem_DelayNormal.Index = 2
        MenuItem_DelayNormal.Text = "Normal"

        MenuItem_DelaySlow.Index = 3
        MenuItem_DelaySlow.Text = "Slow"
        '---------
        '---Speed-
        MenuItem_Speed.Index = 1
        MenuItem_Speed.MenuItems.AddRange(New MenuItem() {MenuItem_SpeedFastest, MenuItem_SpeedFast, MenuItem_SpeedNormal, MenuItem_SpeedSlow})
        MenuItem_Speed.Text = "Speed of hiding"
        '
        MenuItem_SpeedFastest.Index = 0
        MenuItem_SpeedFastest.Text = "Fastest"

        MenuItem_SpeedFast.Index = 1
        MenuItem_SpeedFast.Text = "Fast"

        MenuItem_SpeedNormal.Index = 2
        MenuItem_SpeedNormal.Text = "Normal"

        MenuItem_SpeedSlow.Index = 3
        MenuItem_SpeedSlow.Text = "Slow"
        '----------------------

        Me.Menu = MyMainMenu                ' Bind the main menu to the form
        MenuItem_View.Index = 1
        Me.ResumeLayout(False)               'Resume normal layout logic

    End Sub


    Private Sub MenuItem_AutoHide_Click(sender As Object, e As System.EventArgs) Handles MenuItem_AutoHideOnOff.Click
        ' Passes the inverse of the current tick, so each click toggles. The menu's Checked state
        ' is what records whether auto-hide is on.
        AutoHide_OnOff(Not MenuItem_AutoHideOnOff.Checked)
    End Sub

    Private Sub AutoHide_OnOff(ByVal _val As Boolean)
        MenuItem_AutoHideOnOff.Checked = _val
        ' Puts the form fully on screen in both cases, so switching auto-hide off does not leave
        ' it parked past the edge.
        Me.Left = 0

        ' Only the Elapsed handlers are added or removed; the timers themselves are not started or
        ' stopped here. Each call with True adds one more subscription, and each call with False
        ' removes one.
        If _val = True Then
            MenuItem_AutoHideSettings.Enabled = True
            AddHandler Timer_AutoHide.Elapsed, AddressOf Timer_AutoHide_Tick
            AddHandler Timer_MouseWatch.Elapsed, AddressOf Timer_MouseWatch_Tick

        Else
            MenuItem_AutoHideSettings.Enabled = False
            RemoveHandler Timer_AutoHide.Elapsed, AddressOf Timer_AutoHide_Tick
            RemoveHandler Timer_MouseWatch.Elapsed, AddressOf Timer_MouseWatch_Tick
        End If


        ' Writes the flag into the row whose Name is AutoHide; a Boolean assigned to Value becomes
        ' "True" or "False". Every Element needs a Name child, or reading its Value throws. The
        ' file is saved even when no row matches.
        For Each h As XElement In xdoc.Element("Table").Elements("Element")
            Dim name As String = h.Element("Name").Value

            If name = "AutoHide" Then
                h.Element("Value").Value = _val
            End If

        Next

        xdoc.Save(xdocfilename)
    End Sub

    Private Sub MenuItem_Delay_Click(sender As Object, e As System.EventArgs) Handles MenuItem_DelayFastest.Click, MenuItem_DelayFast.Click, MenuItem_DelayNormal.Click, MenuItem_DelaySlow.Click

        ' Detached while the delay values change, so no further Elapsed event reaches the handlers
        ' mid-update. They are reattached at the end only if auto-hide is checked, which keeps an
        ' off state off.
        RemoveHandler Timer_AutoHide.Elapsed, AddressOf Timer_AutoHide_Tick
        RemoveHandler Timer_MouseWatch.Elapsed, AddressOf Timer_MouseWatch_Tick

        MenuItem_DelayFastest.Checked = False
        MenuItem_DelayFast.Checked = False
        MenuItem_DelayNormal.Checked = False
        MenuItem_DelaySlow.Checked = False

        ' Chooses the case by caption through late binding on sender, so a caption matching no
        ' case leaves all four items unchecked and nothing saved. Each case stores its index, 0 to
        ' 3, under AutoHideValueDelay. It then sets both the countdown and its reload value, so
        ' the next SHOW period starts from the new full delay.
        Select Case sender.Text
            Case "Fastest"
                D_state = 0

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueDelay" Then
                        h.Element("Value").Value = D_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                TIME_SHOW = 300
                TOD_VARIABLE = TimeOfDelay.Fastest
                TOD_CONST = TimeOfDelay.Fastest
                MenuItem_DelayFastest.Checked = True

            Case "Fast"
                D_state = 1

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueDelay" Then
                        h.Element("Value").Value = D_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                TIME_SHOW = 1000
                TOD_VARIABLE = TimeOfDelay.Fast
                TOD_CONST = TimeOfDelay.Fast
                MenuItem_DelayFast.Checked = True

            Case "Normal"
                D_state = 2

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueDelay" Then
                        h.Element("Value").Value = D_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                TIME_SHOW = 1500
                TOD_VARIABLE = TimeOfDelay.Normal
                TOD_CONST = TimeOfDelay.Normal
                MenuItem_DelayNormal.Checked = True

            Case "Slow"
                D_state = 3

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueDelay" Then
                        h.Element("Value").Value = D_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                TIME_SHOW = 3000
                TOD_VARIABLE = TimeOfDelay.Slow
                TOD_CONST = TimeOfDelay.Slow
                MenuItem_DelaySlow.Checked = True


        End Select

        If MenuItem_AutoHideOnOff.Checked Then
            AddHandler Timer_AutoHide.Elapsed, AddressOf Timer_AutoHide_Tick
            AddHandler Timer_MouseWatch.Elapsed, AddressOf Timer_MouseWatch_Tick
        End If

    End Sub

    Private Sub MenuItem_Speed_Click(sender As Object, e As EventArgs) Handles MenuItem_SpeedFastest.Click, MenuItem_SpeedFast.Click, MenuItem_SpeedNormal.Click, MenuItem_SpeedSlow.Click

        MenuItem_SpeedFastest.Checked = False
        MenuItem_SpeedFast.Checked = False
        MenuItem_SpeedNormal.Checked = False
        MenuItem_SpeedSlow.Checked = False


        ' Unlike the delay handler, this one leaves the timer handlers attached. SpeedOfHD is read
        ' on each HIDING tick, so a change applies from the next slide step. The index, 0 to 3, is
        ' saved under AutoHideValueSpeed, and a caption matching no case leaves all four items
        ' unchecked.
        Select Case sender.Text
            Case "Fastest"
                S_state = 0

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueSpeed" Then
                        h.Element("Value").Value = S_state
                    End If

                Next

                xdoc.Save(xdocfilename)


                SpeedOfHD = SpeedOfHiding.FASTEST
                MenuItem_SpeedFastest.Checked = True

            Case "Fast"

                S_state = 1

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueSpeed" Then
                        h.Element("Value").Value = S_state
                    End If

                Next

                xdoc.Save(xdocfilename)


                SpeedOfHD = SpeedOfHiding.FAST
                MenuItem_SpeedFast.Checked = True

            Case "Normal"

                S_state = 2

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueSpeed" Then
                        h.Element("Value").Value = S_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                SpeedOfHD = SpeedOfHiding.NORMAL
                MenuItem_SpeedNormal.Checked = True

            Case "Slow"

                S_state = 3

                For Each h As XElement In xdoc.Element("Table").Elements("Element")
                    Dim name As String = h.Element("Name").Value

                    If name = "AutoHideValueSpeed" Then
                        h.Element("Value").Value = S_state
                    End If

                Next

                xdoc.Save(xdocfilename)

                SpeedOfHD = SpeedOfHiding.SLOW
                MenuItem_SpeedSlow.Checked = True


        End Select
    End Sub

#Region "-> DEMO FUNCTION <-"

    Private Sub MenuItem_DemoAddNND_Click(sender As Object, e As EventArgs) Handles MenuItem_DemoAddNND.Click
        Dim arr(7) As Byte
        '  NOW add one NND by arr_data
        ' Find OBJ

        For Each element In xdocDB.Element("Table").Element("NND").Elements("Element")
            ' The stored NND_Number text is compared with the spinner's Decimal through VB
            ' conversion. The first match fills bytes 4 to 7, each converted from text to Byte; if
            ' nothing matches, those bytes stay 0.
            If element.Elements("NND_Number").Value = NumericUpDown_NND.Value Then

                arr(4) = element.Elements("NND_Manufacture").Value
                arr(5) = element.Elements("NND_MCU").Value
                arr(6) = element.Elements("NND_OBJs").Value
                arr(7) = element.Elements("NND_OBJmodelID").Value


                Exit For
            End If

        Next

        ' Converting the spinner value to Byte throws above 255. The same number indexes arrNND.
        Dim lnnd As Byte = NumericUpDown_NND.Value
        Dim sn As String = arrCAN(g_can).arrNND(lnnd).SerialStr

        If sn IsNot Nothing Then
            ' Splits the 8-character serial into four pairs, and the &H prefix makes VB read each
            ' pair as hex. For example, "0A1B2C3D" gives 10, 27, 44 and 61. Any other length
            ' leaves bytes 0 to 3 at zero.
            If sn.Length = 8 Then
                arr(0) = "&H" & Mid$(sn, 1, 2)
                arr(1) = "&H" & Mid$(sn, 3, 2)
                arr(2) = "&H" & Mid$(sn, 5, 2)
                arr(3) = "&H" & Mid$(sn, 7, 2)
            End If
        End If

        ' Set before the event is raised, so the flag is already in place when handlers run.
        arrCAN(g_can).arrNND(lnnd).virtual = True

        ' Sends the 8-byte payload under key DB1xx: the serial in bytes 0 to 3, then the
        ' manufacturer, MCU, OBJs and model ID fields from the database record.
        evCAN.CauseEvent_evSyraVik_Serial(g_can, lnnd, find_CRIS(lnnd), evSyraVik_Serial.enumkey.DB1xx, arr)

    End Sub

    Private Sub MenuItemDemo_RemoveNND_Click(sender As Object, e As EventArgs) Handles MenuItemDemo_RemoveNND.Click
        Dim arr(7) As Byte
        arr(0) = 1 'Overload!

        ' The 8-byte payload has only its first byte set, to 1. The node number comes from the
        ' spinner, and find_CRIS supplies its CRIS.
        evCAN.CauseEvent_evSyraVik_Alarm(g_can, NumericUpDown_NND.Value, find_CRIS(NumericUpDown_NND.Value), arr)
    End Sub
#End Region

    Private Sub Button_PrgBoot_Click(sender As Object, e As EventArgs) Handles Button_PrgBoot.Click '! IMPORTANT
        ' Runs only when a list item is selected, but the node acted on is g_XAF.NND, not the
        ' selected item.
        If Not CheckedListBox_NND.SelectedItem = Nothing Then

            ' Both busy flags stay raised for the whole sequence and are cleared in reverse order
            ' at the end. isViewMess is switched off meanwhile, and its earlier value is restored
            ' afterwards.
            can_busy = True
            isBusy = True

            Dim bak_isViewMess As Boolean = isViewMess
            isViewMess = False

            RemoveChip(g_XAF.NND)
            ' AndAlso short-circuits, so ISP_MAKE_BOOT runs only after Go_ModeISP returns _OK, and
            ' smart boot runs only if both succeed. NewChipMode(ChipMode.none) runs whatever these
            ' calls return.
            If Go_ModeISP() = _OK AndAlso ISP_MAKE_BOOT(g_XAF.NND, g_XAF.CRIS) = _OK Then ISP_GO_SMART_BOOT()
            NewChipMode(ChipMode.none)

            isViewMess = bak_isViewMess

            isBusy = False
            can_busy = False
        End If
    End Sub

End Class
