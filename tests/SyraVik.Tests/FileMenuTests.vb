Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class FileMenuTests

    ''' <summary>
    ''' Answers the modal windows a menu command opens, from a timer on the UI thread: the file dialog
    ''' gets _file and OK (Mono's dialog: file name box and Open/Save button), message boxes are read
    ''' and closed.
    ''' </summary>
    Friend Class Answerer
        Implements IDisposable
        Private WithEvents mTimer As New Timer With {.Interval = 100}
        Private mDialog As FileDialog, mFile As String
        Public ReadOnly Messages As New List(Of String)

        Public Sub New(ByVal owner As Form, ByVal dialog As String, ByVal file As String)
            mDialog = owner.GetType().GetProperty(dialog, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
            mFile = file
            mTimer.Start()
        End Sub

        Private Function Field(ByVal type As Type, ByVal obj As Object, ByVal name As String) As Object
            Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
        End Function

        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(Field(f.GetType(), f, "msgbox_text"))
                    f.Close()
                End If
            Next
            Dim ok As Button = Field(GetType(FileDialog), mDialog, "openSaveButton")
            If mFile IsNot Nothing AndAlso ok.Visible Then
                CType(Field(GetType(FileDialog), mDialog, "fileNameComboBox"), ComboBox).Text = mFile
                mFile = Nothing
                ok.PerformClick()
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

    Private Shared Function HexLine(ByVal adr As Integer, ByVal type As Integer, ByVal data() As Byte) As String
        Return ":" & data.Length.ToString("X2") & adr.ToString("X4") & type.ToString("X2") & String.Concat(data.Select(Function(b) b.ToString("X2"))) & "00"
    End Function

    ''' <summary>
    ''' An application image for node 01 (F040 at 0x1A00 in TBus-5.0.xml): CRC from 0x30, MCU id 7,
    ''' name "TESTAPP1" and version "1.2a" after the MCU fields.
    ''' </summary>
    Private Shared Sub WriteHex(ByVal file As String)
        Dim img(71) As Byte
        img(0) = 1 : img(&H22) = &HFF : img(&H23) = &HFF
        img(&H30) = 1 : img(&H31) = 7 : img(58) = 1
        Text.Encoding.ASCII.GetBytes("TESTAPP11.2a").CopyTo(img, 59)
        Dim lines As New List(Of String)
        For a As Integer = 0 To img.Length - 1 Step 16
            lines.Add(HexLine(&H1A00 + a, 0, img.Skip(a).Take(16).ToArray()))
        Next
        lines.Add(":00000001FF")
        IO.File.WriteAllLines(file, lines)
    End Sub

    ''' <summary>
    ''' File > Create firmware pack: a script for node 01 gives FF011261.BIN under BIN\ (header CRC32,
    ''' sizes, the records and the image), and a script with a bad line writes nothing and names the line.
    ''' </summary>
    <Fact>
    Public Sub CreateFirmwarePack_WritesPackFromScript()
        UpdateCheckTests.LoadCopy()
        Dim root As String = Path.Combine(Path.GetTempPath(), "syravik-fw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "HEX"))
        WriteHex(Path.Combine(root, "HEX", "app.hex"))
        Dim script As String = Path.Combine(root, "pack.txt")
        Dim lines() As String = {"; test pack", "[@01]", "[APP]", " TEST", "[VER]", " 1.2a", "[#01]",
            "%" & root.Replace("/", "\") & "\HEX\%", """app.hex""", "©", "[CMD]", "!xxnnxxxx 2 01 02 __ __ __ __ __ __ 0 0 0 0 100ms", "[END]"}
        File.WriteAllBytes(script, Text.Encoding.Default.GetBytes(String.Join(vbCrLf, lines)))

        Using frm As New SyraVik.frmMain
            Using ans As New Answerer(frm, "OpenFileDialog1", script)
                frm.miFirmwarePack.PerformClick()
                Assert.Single(ans.Messages)
                Assert.EndsWith(Path.Combine(root, "BIN").Replace("/", "\") & "\FF011261.BIN", ans.Messages(0))
            End Using
            Dim pack() As Byte = File.ReadAllBytes(Path.Combine(root, "BIN", "FF011261.BIN"))
            Assert.Equal(SyraVik.modBoot.CalculateCRC32(pack, 0, 4), BitConverter.ToUInt32(pack, 0))
            Assert.Equal("PACK", Text.Encoding.ASCII.GetString(pack, 4, 4))
            Assert.Equal(pack.Length - 4, BitConverter.ToInt32(pack, 12))
            Dim img As Integer = BitConverter.ToInt32(pack, 8)
            Assert.Equal("TESTAPP1", Text.Encoding.ASCII.GetString(pack, img + 59, 8))
            ' Nine records before the image: 4 headers, the © record (MCU 7, image offset 0, size 72,
            ' device offset), [CMD], the command (nn is FF after a header: id FFFFFFFF >> 3, data 01 02), [END] and FF.
            Dim rec As Integer = img - 9 * 16
            Assert.Equal({169, 1, 7, 2, 0, 0, 0, 0, 72, 0, 0, 0, 0, &H1A, 0, 0}, pack.Skip(rec + 4 * 16).Take(16).Select(Function(b) CInt(b)).ToArray())
            Assert.Equal({33, 2, 100, 0, &HFF, &HFF, &HFF, &H1F, 1, 2}, pack.Skip(rec + 6 * 16).Take(10).Select(Function(b) CInt(b)).ToArray())

            lines(11) = "Xbad"
            File.WriteAllBytes(script, Text.Encoding.Default.GetBytes(String.Join(vbCrLf, lines)))
            File.Delete(Path.Combine(root, "BIN", "FF011261.BIN"))
            Using ans As New Answerer(frm, "OpenFileDialog1", script)
                frm.miFirmwarePack.PerformClick()
                Assert.Equal({"Unknown command in line: 12"}, ans.Messages.ToArray())
            End Using
            Assert.False(File.Exists(Path.Combine(root, "BIN", "FF011261.BIN")))
        End Using
    End Sub

    ''' <summary>
    ''' An ARM application (node 20, C_M4 at 0x08010000 in TBus-5.0.xml) in a pack: the image gets its
    ''' length at 0x0C and its CRC32 from offset 4 at 0, and the © record names MCU 7, size and address.
    ''' </summary>
    <Fact>
    Public Sub CreateFirmwarePack_ArmImage()
        UpdateCheckTests.LoadCopy()
        Dim root As String = Path.Combine(Path.GetTempPath(), "syravik-fw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "HEX"))
        Dim img(91) As Byte
        Text.Encoding.ASCII.GetBytes("APP ").CopyTo(img, 4)
        img(&H10) = &H20 : img(&H40) = 1 : img(&H41) = 7
        BitConverter.GetBytes(&H8010050).CopyTo(img, &H44) : BitConverter.GetBytes(&H8010054).CopyTo(img, &H48)
        Text.Encoding.ASCII.GetBytes("2.0bARMAPP01").CopyTo(img, &H50)
        Dim lines As New List(Of String) From {HexLine(0, 4, {8, 1})}
        For a As Integer = 0 To img.Length - 1 Step 16
            lines.Add(HexLine(a, 0, img.Skip(a).Take(16).ToArray()))
        Next
        lines.Add(":00000001FF")
        File.WriteAllLines(Path.Combine(root, "HEX", "arm.hex"), lines)
        Dim script As String = Path.Combine(root, "pack.txt")
        File.WriteAllLines(script, {"[@20]", "[APP]", " TEST", "[VER]", " 2.0b", "[#20]", "%" & root.Replace("/", "\") & "\HEX\%", """arm.hex""", "©", "[END]"})

        Using frm As New SyraVik.frmMain
            Using ans As New Answerer(frm, "OpenFileDialog1", script)
                frm.miFirmwarePack.PerformClick()
                Assert.Contains("«ARMAPP01» ver. 2.0b (7) 92", ans.Messages.Single())
            End Using
        End Using
        Dim pack() As Byte = File.ReadAllBytes(Path.Combine(root, "BIN", "FF202062.BIN"))
        Dim at As Integer = BitConverter.ToInt32(pack, 8)
        Dim arm() As Byte = pack.Skip(at).Take(92).ToArray()
        Assert.Equal(88, BitConverter.ToInt32(arm, &HC))
        Assert.Equal(SyraVik.modBoot.CalculateCRC32(arm, 0, 4), BitConverter.ToUInt32(arm, 0))
        Assert.Equal({169, &H20, 7, 2, 0, 0, 0, 0, 92, 0, 0, 0, 0, 0, 1, 8}, pack.Skip(at - 3 * 16).Take(16).Select(Function(b) CInt(b)).ToArray())
    End Sub

    ''' <summary>File > Application: the chosen database is saved as Path_DB_xml and the next start loads it.</summary>
    <Fact>
    Public Sub FileApplication_NextStartLoadsChosenDatabase()
        Dim dir As String = UpdateCheckTests.LoadCopy()
        Dim other As String = Path.Combine(dir, "Other.xml")
        File.Copy(Path.Combine(dir, "TBus-5.0.xml"), other)
        Using frm As New SyraVik.frmMain, ans As New Answerer(frm, "OpenFileDialog1", other)
            CType(GetType(SyraVik.frmMain).GetProperty("mnuApplication", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), MenuItem).PerformClick()
            Assert.StartsWith("Restart ", Assert.Single(ans.Messages))
        End Using
        SyraVik.modMain.LoadData(dir)
        Assert.Equal(other, SyraVik.modStartUp.xdocDBfilename)
        Assert.Equal("Other", SyraVik.modStartUp.DBName)
    End Sub

End Class
