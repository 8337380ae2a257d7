''' <summary>
''' Empty tool window; the constructor only builds the designer layout.
''' </summary>
Public Class frmRUpdate

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
