' Drives application loading over CAN for the nodes in CheckedListBox_NND and keeps the XML
' settings (xdoc) and the node database (xdocDB) in step with the user's choices. Each list item
' begins with a two-digit hex node number and ends with a status: "%" while loading, "OK" when
' done, "Err" on failure. TimerMultiLoadAPP_Tick reads these suffixes on every tick. It starts
' loads through loadapp, clears each finished node's filter through checkNND, and queues failed
' indices in MLErrorArr for a retry pass. The CRIS and MCU handlers write a hex directory,
' per-node hex paths and MCU ids into xdocDB for the selected CRIS's min_NND..max_NND range, and
' Update_ToolTipCRIS mirrors the directory back into xdoc.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports SyraVik.modBoot
Imports System.IO
Imports System.Xml.Linq
Imports System.Drawing.Drawing2D
Imports System.Object
Imports SyraVik.modStartUp
Imports SyraVik.modCAN

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for the hex directory through ChooseNNDdir when the Path_NND setting holds no value; VB
    ''' treats an empty string as equal to Nothing here.
    ''' </summary>
    Private Sub checkNNDdirExists()
        For Each xe As XElement In xdoc.Element("Table").Elements("Element")
            Dim xename As String = xe.Element("Name").Value
            If xename = "Path_NND" Then
                If xe.Element("Value").Value = Nothing Then
                    ChooseNNDdir()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' One step of the multi-load state machine. MLcounter runs 1..5 and then wraps to 0, so a load
    ''' starts on the first tick of a cycle in the main pass and on the fourth in the retry pass.
    ''' Only one load is outstanding at a time because startNextLoad is cleared when a load starts
    ''' and set again only once the node's status settles.
    ''' </summary>
    Private Sub TimerMultiLoadAPP_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMultiLoadAPP.Tick
        MLcounter += 1
        Try
            ' The main pass ends when the index passes the list, or after more than five ticks in
            ' which no item showed "%".
            If currentNND >= nndcount Or multiloadfails > 5 Then
                EndOfML = True
                If MLErrorArr.Count = 0 Then
                    TimerMultiLoadAPP.Stop()
                    TimerMultiLoadAPP.Enabled = False
                    Button_StopMultiLoad.Enabled = False
                    startNextLoad = True
                    refreshnndlist()
                    stopmultiload = False
                    EndOfML = False
                    Return
                Else
                    refreshnndlist()
                    ' Starts the retry pass. Every retry that fails again counts against maxErr;
                    ' with two failed nodes, for example, maxErr becomes 6. currentNND jumps to
                    ' the first queued index.
                    maxErr = MLErrorArr.Count * 3
                    errCount = 0
                    multiloadfails = 0
                    startNextLoad = True
                    currentNND = MLErrorArr(0)
                    MLErrorArr.RemoveAt(0)
                    If stopmultiload Then
                        ' Pushing the index to nndcount sends the next tick back into the
                        ' end-of-pass branch, which is how stopmultiload takes effect.
                        currentNND = nndcount
                    End If
                End If
            End If
            Dim n As Integer = currentNND
            ' The first two characters of the item are parsed as a hex byte; "1A..." gives node
            ' 26.
            Dim nnd As Byte = "&H" & Microsoft.VisualBasic.Left(CheckedListBox_NND.Items(n), 2)
            If Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(n), 3) = "Err" Then
                MLErrorArr.Add(currentNND)
                If EndOfML Then
                    errCount += 1
                    If errCount >= maxErr Then
                        stopmultiload = True
                    End If
                    currentNND = MLErrorArr(0)
                    MLErrorArr.RemoveAt(0)
                Else
                    currentNND += 1
                End If
                multiloadfails = 0
                startNextLoad = True
                If stopmultiload Then
                    currentNND = nndcount
                End If
                MsgBox("Multi-load error on: " + Microsoft.VisualBasic.Left(CheckedListBox_NND.Items(n), 2))
                Return
            End If
            ' And binds tighter than Or, so the test reads (not loading And ends with "OK") Or
            ' skipnnd. A node that loadapp skipped is therefore also treated as finished.
            If Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(n), 1) <> "%" And Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(n), 2) = "OK" Or skipnnd Then
                ' Clearing the node's filter marks it as done, so a later run does not load it
                ' again unless it is rechecked.
                checkNND(nnd, g_can, currentNND, False)
                multiloadfails = 0
                startNextLoad = True
                If EndOfML Then
                    If MLErrorArr.Count = 0 Then
                        ' With no queued failures left in the retry pass, the run stops on the
                        ' next tick.
                        stopmultiload = True
                    Else
                        currentNND = MLErrorArr(0)
                        MLErrorArr.RemoveAt(0)
                    End If
                Else
                    currentNND += 1
                End If
                If stopmultiload Then
                    currentNND = nndcount
                End If

                ' Resetting to 0 makes the next tick land on MLcounter = 1, the main-pass load
                ' slot.
                MLcounter = 0
                Return
            End If

            If currentNND < nndcount And startNextLoad Then
                If EndOfML Then
                    If MLcounter = 4 Then
                        startNextLoad = False
                        loadapp(currentNND)
                    End If
                Else
                    If MLcounter = 1 Then
                        startNextLoad = False
                        loadapp(currentNND)
                    End If
                End If
            End If

            If checknndloading() = False Then
                multiloadfails += 1
            End If

        Catch ex As Exception
        End Try

        ' Keeps MLcounter cycling, so the load slot at 1 or 4 comes back every five ticks.
        If MLcounter > 4 Then
            MLcounter = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any of the first nndcount items ends with "%".
    ''' </summary>
    Private Function checknndloading() As Boolean
        For i As Integer = 0 To nndcount - 1
            If Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(i), 1) = "%" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Finds the xdocDB NND element whose number matches the decimal text of nnd. It sets both the
    ''' stored filter and the in-memory arrCAN flag to State, saves the file at once, and stops at
    ''' the first match.
    ''' </summary>
    Private Sub checkNND(ByVal nnd As Byte, ByVal can As Byte, ByVal index As Integer, ByVal State As Boolean)
        For Each xe As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
            If xe.Elements("NND_Number").Value = CStr(nnd) Then
                xe.Elements("NND_Filter").Value = State
                arrCAN(can).arrNND(nnd).Filter_NND = State
                xdocDB.Save(xdocDBfilename)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts a direct-flash update for list item i when the node's filter is set or loadallnnd is
    ''' on. Otherwise it sets skipnnd so the timer treats the node as finished.
    ''' </summary>
    Private Sub loadapp(ByVal i As Integer)
        skipnnd = False
        If Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(i), 1) <> "%" Then
            ' The progress maximum is reset only when the node is not already loading, so a
            ' transfer under way keeps its value.
            arrBootNND_max(i) = 0
        End If

        Dim nnd As Byte = "&H" & Microsoft.VisualBasic.Left(CheckedListBox_NND.Items(i), 2)
        If arrCAN(g_can).arrNND(nnd).Filter_NND Or loadallnnd Then
            Dim bootinfo As BOOT_INFO_STRUCT = Nothing
            If PrepareBootInfo(nnd, g_can, bootinfo) Then
                bootinfo.CAN = g_can
                bootinfo.NND = nnd
                bootinfo.APP.crc = True
                ' Guards against starting a second update on a node that already shows progress.
                If Microsoft.VisualBasic.Right(CheckedListBox_NND.Items(i), 1) <> "%" Then
                    BOOT_ARM_UpdateAPP(bootinfo, enumBootMethod._DirectFlash)
                End If
            Else
                ' A missing hex file is reported and the node is skipped rather than retried.
                skipnnd = True
                MsgBox("Can't find file: " + bootinfo.APP.pathHex)
            End If
        Else
            skipnnd = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list and reapplies the CRIS selection only when RefreshNND is set, clearing the
    ''' flag first so one request causes a single rebuild.
    ''' </summary>
    Public Sub refreshnndlist()
        If RefreshNND Then
            RefreshNND = False
            CheckListNND_Refresh_Block()
            cmbcris_selectedindexchanged()
        End If
    End Sub

    ''' <summary>
    ''' Sets nndcount from the list and sets the filter on every listed node, so a following run
    ''' covers them all.
    ''' </summary>
    Private Sub checkAllNND()
        nndcount = CheckedListBox_NND.Items.Count
        For i As Integer = 0 To nndcount - 1
            Dim num As Byte = "&H" & Microsoft.VisualBasic.Left(CheckedListBox_NND.Items(i), 2)
            checkNND(num, g_can, currentNND, True)
        Next
    End Sub

    ''' <summary>
    ''' Only raises stopmultiload; the timer acts on it at its next status change.
    ''' </summary>
    Private Sub Button_StopMultiLoad_Click(sender As Object, e As EventArgs) Handles Button_StopMultiLoad.Click
        Try
            stopmultiload = True
            Button_StopMultiLoad.Enabled = False
        Catch f As Exception
            MsgBox(f.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full path of the first file in dirpath whose name ends with nnd + ".hex", such
    ''' as "app_1A.hex" for "1A". It returns an empty string when there is no match or when reading
    ''' the directory fails, and shows the error in that case.
    ''' </summary>
    Private Function findpathNND(ByVal dirpath As String, ByVal nnd As String) As String
        Try
            Dim path As String = ""
            Dim di As DirectoryInfo = New DirectoryInfo(dirpath)
            Dim aFiles As FileInfo() = di.GetFiles()
            For Each aFile As FileInfo In aFiles
                If aFile.Name.Contains(nnd) Then
                    ' The six-character tail matches only when nnd is two characters, so
                    ' "1A_app.hex" is not accepted even though Contains passed.
                    If Microsoft.VisualBasic.Right(aFile.Name, 6) = (nnd + ".hex") Then
                        Return aFile.FullName
                    End If
                End If
            Next
            Return path
        Catch ex As Exception
            MsgBox(ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the smallest working-area height as Width and the largest as Height. With screens
    ''' 1040 and 1400 high, the result is Size(1040, 1400).
    ''' </summary>
    Private Function CheckScreensResolutions() As System.Drawing.Size 'Return Size, depends on maximum Screen height
        Dim minheight As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Size.Height
        Dim maxheight As Integer = 0
        For Each currentScreen As Screen In Screen.AllScreens
            If currentScreen.WorkingArea.Size.Height > maxheight Then
                maxheight = currentScreen.WorkingArea.Size.Height
            End If
            If currentScreen.WorkingArea.Size.Height < minheight Then
                minheight = currentScreen.WorkingArea.Size.Height
            End If
        Next
        Return New Size(minheight, maxheight)
    End Function

    Private Sub sendmess()
        ' Sends a single message on the current channel g_can through hwCAN.SendCanMsg with fixed
        ' arguments.
        hwCAN.SendCanMsg(g_can, 0, &H80, 8, Nothing)
    End Sub

    Private Sub TSMenuItem_PathAPP_Click(sender As Object, e As EventArgs) Handles TSMenuItem_PathAPP.Click

        Try
            Dim fbd As New System.Windows.Forms.FolderBrowserDialog()
            fbd.ShowNewFolderButton = False
            fbd.Description = "You need to choose directory with NND APP files"
            Dim MaxNNDNum As Integer

            For Each xe As XElement In xdoc.Element("Table").Elements("Element")
                Dim xename As String = xe.Element("Name").Value
                If xename = "Path_NND" Then
                    If xe.Element("Value").Value <> Nothing Then
                        ' Opens the dialog at the last saved hex directory when one is stored.
                        fbd.SelectedPath = xe.Element("Value").Value
                    End If
                End If
            Next

            If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                For Each xeCRIS As XElement In xdocDB.Element("Table").Element("CRIS").Elements("Element")
                    ' ID_CRIS text is compared with the selected combo index, so element ids must
                    ' follow the combo order.
                    If (xeCRIS.Elements("ID_CRIS").Value) = ComboBox_CRIS.SelectedIndex Then
                        Dim MinNNDNum As Integer = xeCRIS.Elements("min_NND").Value
                        MaxNNDNum = xeCRIS.Elements("max_NND").Value
                        xeCRIS.Elements("CRIS_Hex_Directory").Value = fbd.SelectedPath
                        xdocDB.Save(xdocDBfilename)
                        ' For every node number in the CRIS range, stores the matching hex file
                        ' path or an empty string. The database is saved after each node.
                        For nndnum = MinNNDNum To MaxNNDNum
                            For Each xeNND As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                                If (xeNND.Elements("NND_Number").Value) = nndnum Then
                                    xeNND.Elements("NND_PathAPP").Value = findpathNND(fbd.SelectedPath, byteHEX(nndnum))
                                    xdocDB.Save(xdocDBfilename)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                Next

                MsgBox("APP Path for this CRIS was succesfully updated")
                Update_ToolTipCRIS()

                ' Saves the chosen folder as Path_NND so the next dialog opens there.
                For Each xe As XElement In xdoc.Element("Table").Elements("Element")
                    Dim xename As String = xe.Element("Name").Value
                    If xename = "Path_NND" Then
                        xe.Element("Value").Value = fbd.SelectedPath
                        xdoc.Save(xdocfilename)
                        Exit For
                    End If
                Next
            End If
        Catch e1 As Exception
            MsgBox(e1.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the selected MCU for the current CRIS and copies that MCU's ID_MCU into every node of
    ''' the CRIS range. The MCU name is the first space-separated word of the item text. An index of
    ''' -1, as set by Reset_TSCB_MCU, is ignored.
    ''' </summary>
    Private Sub TSComboBox_MCU_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TSComboBox_MCU.SelectedIndexChanged
        If TSComboBox_MCU.SelectedIndex <> -1 Then
            Dim MCU() As String = Split(TSComboBox_MCU.SelectedItem.ToString)
            For Each xeCRIS As XElement In xdocDB.Element("Table").Element("CRIS").Elements("Element")
                If (xeCRIS.Elements("ID_CRIS").Value) = ComboBox_CRIS.SelectedIndex Then
                    Dim MCUNo As Integer
                    Dim MinNNDNum As Integer = xeCRIS.Elements("min_NND").Value
                    Dim MaxNNDNum As Integer = xeCRIS.Elements("max_NND").Value
                    xeCRIS.Elements("CRIS_MCU_name").Value = MCU(0)
                    xdocDB.Save(xdocDBfilename)
                    For Each xeMCU As XElement In xdocDB.Element("Table").Element("MCU").Elements("Element")
                        If xeMCU.Elements("MCU_Name").Value = MCU(0) Then
                            MCUNo = xeMCU.Elements("ID_MCU").Value
                            For nndnum = MinNNDNum To MaxNNDNum
                                For Each xeNND As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                                    If (xeNND.Elements("NND_Number").Value) = nndnum Then
                                        xeNND.Elements("NND_MCU").Value = MCUNo
                                        xdocDB.Save(xdocDBfilename)
                                        Exit For
                                    End If
                                Next
                            Next
                            Exit For
                        End If
                    Next
                End If
            Next
            Update_ToolTipCRIS()
        End If
    End Sub


    ''' <summary>
    ''' Auto-loads node nnd using the hex path saved in the database rather than the one
    ''' PrepareBootInfo finds. It proceeds only when that path ends with ".hex" and the node is not
    ''' already booting.
    ''' </summary>
    Private Sub AutoLoadAPP(ByVal nnd As Integer)
        Dim bootinfo As BOOT_INFO_STRUCT = Nothing
        If PrepareBootInfo(nnd, g_can, bootinfo) Then
            bootinfo.CAN = g_can
            bootinfo.NND = nnd
            For Each xe As XElement In xdocDB.Element("Table").Element("NND").Elements("Element")
                If (xe.Elements("NND_Number").Value) = nnd Then
                    bootinfo.APP.pathHex = xe.Elements("NND_PathAPP").Value
                    Exit For
                End If
            Next
            If Microsoft.VisualBasic.Right(bootinfo.APP.pathHex, 4) = ".hex" Then
                bootinfo.APP.crc = True
                If arrCAN(g_can).arrNND(nnd).isBooting = False Then
                    not_correct_nnd.isBooting = True
                    BOOT_ARM_UpdateAPP(bootinfo, enumBootMethod._DirectFlash)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts calls in which not_correct_nnd.NND differs from prevNND. A node named with a "BOOT "
    ''' prefix is counted. A node whose name ends with its own hex number has NND set back to
    ''' prevNND and is also counted. On the fourth count, the node's list index is recorded, the
    ''' auto-load runs, and NND returns to prevNND.
    ''' </summary>
    Private Sub check_structNND()
        If not_correct_nnd.NND <> not_correct_nnd.prevNND Then
            If Microsoft.VisualBasic.Left(arrCAN(g_can).arrNND(not_correct_nnd.NND).Name, 5) = "BOOT " Then
                not_correct_nnd.autocorrect_counter += 1
            Else
                If Microsoft.VisualBasic.Right(arrCAN(g_can).arrNND(not_correct_nnd.NND).Name, 2) = byteHEX(not_correct_nnd.NND) Then
                    not_correct_nnd.NND = not_correct_nnd.prevNND
                End If
                not_correct_nnd.autocorrect_counter += 1
            End If

            If not_correct_nnd.autocorrect_counter >= 4 Then
                not_correct_nnd.autocorrect_counter = 0
                For x As Integer = 0 To CheckedListBox_NND.Items.Count - 1
                    Dim NND_Num As Byte = "&H" & Microsoft.VisualBasic.Left(CheckedListBox_NND.Items(x), 2)
                    If NND_Num = not_correct_nnd.NND Then
                        not_correct_nnd.index = x
                        Exit For
                    End If
                Next
                AutoLoadAPP(not_correct_nnd.NND)
                not_correct_nnd.NND = not_correct_nnd.prevNND
            End If
        End If

    End Sub


    ''' <summary>
    ''' Sets the CRIS combo tooltip to the selected CRIS's hex directory and MCU name, and copies
    ''' that directory into Path_NND. With no matching CRIS element, the tooltip is cleared.
    ''' </summary>
    Private Sub Update_ToolTipCRIS()
        Dim s As String = ""
        For Each xeCRIS As XElement In xdocDB.Element("Table").Element("CRIS").Elements("Element")
            If (xeCRIS.Elements("ID_CRIS").Value) = ComboBox_CRIS.SelectedIndex Then
                s = xeCRIS.Elements("CRIS_Hex_Directory").Value + vbCrLf + xeCRIS.Elements("CRIS_MCU_name").Value
                For Each xe As XElement In xdoc.Element("Table").Elements("Element")
                    Dim xename As String = xe.Element("Name").Value
                    If xename = "Path_NND" Then
                        xe.Element("Value").Value = xeCRIS.Elements("CRIS_Hex_Directory").Value
                        xdoc.Save(xdocfilename)
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
        ToolTip_CRIS.SetToolTip(ComboBox_CRIS, s)
    End Sub

    ''' <summary>
    ''' Reselects the MCU saved for the current CRIS. Setting the index re-runs
    ''' TSComboBox_MCU_SelectedIndexChanged, which writes the same MCU back; the first -1 assignment
    ''' is ignored by that handler.
    ''' </summary>
    Private Sub Reset_TSCB_MCU()
        For Each xeCRIS As XElement In xdocDB.Element("Table").Element("CRIS").Elements("Element")
            If (xeCRIS.Elements("ID_CRIS").Value) = ComboBox_CRIS.SelectedIndex Then
                TSComboBox_MCU.SelectedIndex = -1
                For j As Integer = 0 To TSComboBox_MCU.Items.Count - 1
                    Dim MCU() As String = Split(TSComboBox_MCU.Items(j).ToString)
                    If MCU(0) = xeCRIS.Elements("CRIS_MCU_name").Value Then
                        TSComboBox_MCU.SelectedIndex = j
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
    End Sub

    Private Sub tsbApp_MouseDown(sender As Object, e As MouseEventArgs) Handles tsbApp.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Opens the feature menu at the pointer on a right click only.
            ContextMenu_EnableFeaures.Show(Cursor.Position) 'In the specified x, y coordinates.
        End If
    End Sub

    ''' <summary>
    ''' Loads the saved auto-load flag. Changing the menu check fires
    ''' TSMI_AutoLoadAPP_CheckedChanged, which saves the value again.
    ''' </summary>
    Private Sub Check_enabled_features()
        For Each xe As XElement In xdoc.Element("Table").Elements("Element")
            Dim xename As String = xe.Element("Name").Value
            If xename = "ENABLE_AutoLoadAPP" Then
                If xe.Element("Value").Value <> ENABLE_AUTOLOAD_APP Then
                    ENABLE_AUTOLOAD_APP = Not ENABLE_AUTOLOAD_APP
                    TSMI_AutoLoadAPP.Checked = ENABLE_AUTOLOAD_APP
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the flag as the text "True" or "False" under ENABLE_AutoLoadAPP.
    ''' </summary>
    Private Sub TSMI_AutoLoadAPP_CheckedChanged(sender As Object, e As EventArgs) Handles TSMI_AutoLoadAPP.CheckedChanged
        ENABLE_AUTOLOAD_APP = TSMI_AutoLoadAPP.Checked
        For Each xe As XElement In xdoc.Element("Table").Elements("Element")
            Dim xename As String = xe.Element("Name").Value
            If xename = "ENABLE_AutoLoadAPP" Then
                xe.Element("Value").Value = ENABLE_AUTOLOAD_APP
                xdoc.Save(xdocfilename)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub TSMI_EnableRelocation_CheckStateChanged(sender As Object, e As EventArgs) Handles TSMI_EnableRelocation.CheckStateChanged
        ' Held in memory only, so it reverts on restart.
        ENABLE_RELOCATION = TSMI_EnableRelocation.Checked
    End Sub


    ''' <summary>
    ''' Writes the embedded font to the temp folder the first time, then opens the file with the
    ''' shell's default handler for .TTF files.
    ''' </summary>
    Private Sub GetFontFromResource()
        Dim pfc As New System.Drawing.Text.PrivateFontCollection
        If (Not System.IO.File.Exists(System.IO.Path.GetTempPath & "\nina.TTF")) Then
            Dim fs As New System.IO.FileStream(System.IO.Path.GetTempPath & "\nina.TTF", System.IO.FileMode.Create, System.IO.FileAccess.Write)
            fs.Write(My.Resources.nina, 0, My.Resources.nina.Length)
            fs.Close()
        End If
        Process.Start(System.IO.Path.GetTempPath & "\nina.TTF")
    End Sub

End Class
