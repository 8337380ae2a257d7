''' <summary>
''' Fills a label with help text read from readme.txt in the startup folder and sizes the form to
''' fit the label; pressing F1 hides the form. If reading fails, the three pictures are hidden and a
''' short message replaces the text.
''' </summary>
Public Class frmHelp
    Private Sub frmHelp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                Me.Hide()
        End Select
    End Sub
    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim i
            Dim StrAsc As String = ""
            Dim TBytes() As Byte = System.IO.File.ReadAllBytes(Application.StartupPath & "\readme.txt")
            For i = 0 To UBound(TBytes)
                ' A zero byte ends the text, and the Є replacement runs only at that point, so a
                ' file with no zero byte is shown without the replacement.
                If TBytes(i) <> 0 Then
                    StrAsc = StrAsc & Chr(TBytes(i))
                Else
                    StrAsc = Replace(StrAsc, "Є", "э")
                    Exit For
                End If
            Next
            lblHelpText.Text = StrAsc
            ' This must follow setting the text and the label's width limit, since AutoSize sizes
            ' the label from both.
            lblHelpText.MaximumSize = New Point(Me.Width - lblHelpText.Left - border * 5, 0)
            ' The form height comes from the label's auto-sized height, plus a margin.
            Me.Height = lblHelpText.Height + border * 15
            PicAlt.Visible = True
            PicShift.Visible = True
            PicMMB.Visible = True
        Catch
            PicAlt.Visible = False
            PicShift.Visible = False
            PicMMB.Visible = False
            lblHelpText.Text = "Can't find help file (readme.txt)"
            Me.Height = 50
        End Try
    End Sub
End Class
