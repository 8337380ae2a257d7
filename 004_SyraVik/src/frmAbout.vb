Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _info As New AssemblyInfo
        Text = "About " & _info.Title
        lblInfo.Text = _info.Title & vbCrLf & "Version " & _info.Version & vbCrLf & _info.Copyright & vbCrLf & _info.Description
    End Sub

End Class
