Imports System.ComponentModel

Partial Class ctrlAnalizer
    Inherits Control

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                DisposeAdd()
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
    End Sub

#Region " Region Controls Fields "

    Private WithEvents mSBH As New HScrollBar
    Private WithEvents mBGW As New BackgroundWorker

#End Region

End Class
