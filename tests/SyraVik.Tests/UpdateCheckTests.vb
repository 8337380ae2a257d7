Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class UpdateCheckTests

    ''' <summary>Copies the data files beside the tests to a new folder and loads them from there.</summary>
    Friend Shared Function LoadCopy() As String
        Dim src As String = Path.GetDirectoryName(GetType(UpdateCheckTests).Assembly.Location)
        Dim dir As String = Path.Combine(Path.GetTempPath(), "syravik11-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In {"Registry.xml", "TBus-5.0.xml", "MessDB.xml", "PGNDB.xml"}
            File.Copy(Path.Combine(src, f), Path.Combine(dir, f))
        Next
        SyraVik.modMain.LoadData(dir)
        Return dir
    End Function

    Private Shared Function ShowUpdate() As String
        Return SyraVik.modStartUp.xdoc.Root.Elements("Element").First(Function(x) x.Element("Name").Value = "ShowUpdate").Element("Value").Value
    End Function

    Private Shared Sub Pump(ByVal cond As Func(Of Boolean), ByVal seconds As Double)
        Dim t0 As DateTime = Now
        Do Until cond() OrElse (Now - t0).TotalSeconds > seconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' The check at load against a loopback update server: a newer release opens frmUpdater with
    ''' its changelog and turns the check off (ShowUpdate 0, saved); then no request is made; the
    ''' program's own version offers nothing.
    ''' </summary>
    <Fact>
    Public Sub CheckForUpdates_OffersOnlyANewerRelease()
        Dim dir As String = LoadCopy()
        Dim port As Integer = AppServiceTests.FreePort()
        Dim version As String = "0.1.25", requests As Integer = 0
        Dim server As New HttpListener
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim ctx As HttpListenerContext = server.GetContext()
                        Threading.Interlocked.Increment(requests)
                        Dim body() As Byte = Text.Encoding.UTF8.GetBytes(If(ctx.Request.Url.AbsolutePath = "/api/app/cbu",
                            "{""app"":{""release"":{""version"":""" & version & """,""note"":""one\ntwo"",""url"":""/download/SyraVik.zip""}}}", ""))
                        ctx.Response.OutputStream.Write(body, 0, body.Length)
                        ctx.Response.Close()
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        serve.IsBackground = True
        serve.Start()
        SyraVik.modMain.UPDATE_HOST = "http://127.0.0.1:" & port
        Dim shown As New List(Of String)
        Try
            Using frm As New SyraVik.frmMain, closer As New Timer With {.Interval = 100}
                AddHandler closer.Tick, Sub()
                                            For Each u As SyraVik.frmUpdater In Application.OpenForms.OfType(Of SyraVik.frmUpdater).ToList()
                                                shown.Add(u.Text & "|" & u.txtboxChangeLog.Text)
                                                u.Close()
                                            Next
                                        End Sub
                closer.Start()
                Dim check As MethodInfo = GetType(SyraVik.frmMain).GetMethod("CheckForUpdates", BindingFlags.NonPublic Or BindingFlags.Instance)

                check.Invoke(frm, Nothing)
                Pump(Function() shown.Count > 0, 10)
                Assert.Equal({"New version available|Version: 0.1.25" & Environment.NewLine & "* one" & vbCrLf & "* two"}, shown.ToArray())
                Assert.Equal("0", ShowUpdate())
                SyraVik.modMain.LoadData(dir)
                Assert.Equal("0", ShowUpdate())
                SyraVik.modMain.UPDATE_HOST = "http://127.0.0.1:" & port

                check.Invoke(frm, Nothing)
                Pump(Function() False, 0.5)
                Assert.Equal(2, requests)

                SyraVik.modStartUp.xdoc.Root.Elements("Element").First(Function(x) x.Element("Name").Value = "ShowUpdate").Element("Value").Value = "1"
                version = "0.1.24"
                check.Invoke(frm, Nothing)
                Pump(Function() requests = 3, 10)
                Pump(Function() False, 1)
                Assert.Equal(3, requests)
                Assert.Equal(1, shown.Count)
                Assert.Equal("1", ShowUpdate())
            End Using
        Finally
            server.Close()
        End Try
    End Sub

End Class
