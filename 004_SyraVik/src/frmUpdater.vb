Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System
Imports System.Diagnostics
Imports System.Net
Imports System.IO

''' <summary>
''' Shows the app's latest release, fetched as JSON from UPDATE_HOST, and lets the user save its
''' zip. On load, the form requests the release endpoint, adding beta=1 only when the version string
''' contains "beta". It parses the reply into the late-bound JObject field and fills the change log.
''' The browse handler reads that same field for the file name and URL, so it only works if loading
''' succeeded.
''' </summary>
Public Class frmUpdater

    ''' <summary>
    ''' Parsed response shared by the load and browse handlers; it stays Nothing if the request or
    ''' parse fails.
    ''' </summary>
    Dim JObject


    Private Sub frmUpdater_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try


            Dim jsonRequest As String
            If "0.1.24".Contains("beta") Then
                jsonRequest = UPDATE_HOST & "/api/app/cbu?beta=1"
            Else
                jsonRequest = UPDATE_HOST & "/api/app/cbu"
            End If


            Using resp = WebRequest.Create(jsonRequest).GetResponse()

            Dim x = resp.GetResponseStream()
            Dim d As System.IO.StreamReader
            d = New System.IO.StreamReader(x)

                Dim t As Newtonsoft.Json.JsonTextReader
                t = New Newtonsoft.Json.JsonTextReader(d)

                JObject = JToken.ReadFrom(t)
                d.Close()
            End Using



                txtboxChangeLog.Text = "Version: " & JObject.SelectToken("app").SelectToken("release").Value(Of String)("version")
            ' Each line feed in the note becomes CRLF plus "* ", so a note "a\nb" shows as bullet
            ' lines "* a" and "* b".
            txtboxChangeLog.Text += Environment.NewLine & "* " & JObject.SelectToken("app").SelectToken("release").Value(Of String)("note").replace(Chr(10), Chr(13) & Chr(10) & "* ")

            Me.Text = "New version available"

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub


    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Try
            Dim dlg = New SaveFileDialog
            ' The suggested name is the release URL with its first ten characters removed. The
            ' download below uses the full URL.
            dlg.FileName = JObject.SelectToken("app").SelectToken("release").Value(Of String)("url").remove(0, 10)
            dlg.Filter = "zip files (*.zip)|*.zip"
            dlg.FilterIndex = 2
            dlg.InitialDirectory = Application.StartupPath
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                If System.IO.File.Exists(dlg.FileName) Then
                    ' This delete is needed because DownloadFile without the overwrite flag throws
                    ' if the target exists.
                    Kill(dlg.FileName)
                End If
                My.Computer.Network.DownloadFile(UPDATE_HOST & JObject.SelectToken("app").SelectToken("release").Value(Of String)("url"), dlg.FileName)
                If System.IO.File.Exists(dlg.FileName) Then
                    MsgBox("Succesfuly downloaded")
                End If
            End If
            ' Closes after both a confirmed and a cancelled dialog, but not after an exception.
            Me.Close()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try


    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblGoToSite.LinkClicked
        Process.Start(UPDATE_HOST & "/app/cbu")
    End Sub
End Class
