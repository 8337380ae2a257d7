Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class AnalizerTests

    ''' <summary>One 16-byte gateway record: CRC-8, ms in bits 18-27, DLC code in bits 28-31, id, data.</summary>
    Friend Shared Function Rec(ByVal ms As Integer, ByVal dlc As Integer, ByVal id As UInteger, ParamArray data() As Byte) As Byte()
        Dim r(15) As Byte
        BitConverter.GetBytes((CUInt(ms) << 18) Or (CUInt(dlc) << 28)).CopyTo(r, 0)
        BitConverter.GetBytes(id).CopyTo(r, 4)
        data.CopyTo(r, 8)
        r(0) = SyraVik.modSyraVikSock.CalculateCRC8_TAB(r, 0, 1, 15)
        Return r
    End Function

    ''' <summary>Object 05 of node 20 on the bus: event frame with status byte _st.</summary>
    Private Shared Function Obj(ByVal ms As Integer, ByVal st As Byte) As Byte()
        Return Rec(ms, 8, &H42000000UI Or (&HFFUI << 13) Or (&H20UI << 5), &HFF, 5, st, 0, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' A recording made for the purpose: time records each second, object 2005 on at 1.2 s and off
    ''' at 3.0 s. The analyser opens it, shows the line and reports the state under cursor A.
    ''' </summary>
    <Fact>
    Public Sub Analizer_ShowsObjectStateFromRecording()
        Const T0 As UInteger = 1700000000UI
        Dim recs As New List(Of Byte())
        recs.Add(Rec(0, 14, T0)) : recs.Add(Obj(500, 0))
        recs.Add(Rec(0, 14, T0 + 1UI)) : recs.Add(Obj(200, 1))
        recs.Add(Rec(0, 14, T0 + 2UI)) : recs.Add(Rec(0, 14, T0 + 3UI)) : recs.Add(Obj(0, 0))
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, recs.SelectMany(Function(r) r).ToArray())

        Using frm As New SyraVik.frmAnalizer
            Dim h As IntPtr = frm.Analizer.Handle
            Dim rf As New SyraVik.clsReadFile
            frm.Analizer.ReadFile = rf
            Assert.True(rf.Open(file))
            frm.tstOBJ.Text = "2005"
            frm.tsbAddOBJ.PerformClick()
            Assert.Equal(3, rf.CountMess)
            Assert.Equal(New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(T0).ToLocalTime, rf.TimeNull)

            Dim states As New List(Of Integer)
            AddHandler frm.Analizer.evAnalizer_ViewStates, Sub(ByRef arr() As SyraVik.modAnalizer.OBJ_TYPE_VIEW) states.Add(arr(0).cur_state)
            ' Cursor A by a left click: 50 ms a pixel, so x 40 is 2.0 s and x 70 is 3.5 s.
            Dim down As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
            down.Invoke(frm.Analizer, {New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0)})
            down.Invoke(frm.Analizer, {New MouseEventArgs(MouseButtons.Left, 1, 70, 30, 0)})
            Assert.Equal({1, 0}, states.ToArray())
            Assert.StartsWith("A 3500 ms", frm.tsslInfo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReadFile_SkipsBadCrcAndTruncatedRecord()
        Dim good() As Byte = Obj(100, 1)
        Dim bad() As Byte = Obj(200, 1) : bad(0) = bad(0) Xor CByte(&HFF)
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, good.Concat(bad).Concat(Obj(300, 0).Take(9)).ToArray())
        Dim rf As New SyraVik.clsReadFile
        Assert.True(rf.Open(file))
        Assert.Equal(1, rf.CountMess)
        Assert.Equal(100, rf.ArrayMess(0).ms)
        Assert.Equal(1, rf.ArraySEC(1))
        Assert.False(rf.Open(file & ".missing"))
    End Sub

End Class
