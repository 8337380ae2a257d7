' Gets a form's on-screen rectangle as drawn by the Desktop Window Manager, falling back to the
' form's own Bounds when that query fails.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

Public Class WindowUtils

    ''' <summary>
    ''' Sequential layout keeps the native RECT field order so DWM fills Left, Top, Right, Bottom
    ''' correctly.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <DllImport("dwmapi.dll")>
    Private Shared Function DwmGetWindowAttribute(
        hwnd As IntPtr,
        dwAttribute As Integer,
        ByRef pvAttribute As RECT,
        cbAttribute As Integer
    ) As Integer
    End Function

    Private Const DWMWA_EXTENDED_FRAME_BOUNDS As Integer = 9

    Public Shared Function GetVisibleBounds(form As Form) As Rectangle
        Dim frameRect As New RECT()
        ' Four Integers give 16 bytes, telling DWM the buffer size.
        Dim size As Integer = Marshal.SizeOf(frameRect)

        ' A zero HRESULT means success; any other value falls through.
        If DwmGetWindowAttribute(form.Handle, DWMWA_EXTENDED_FRAME_BOUNDS, frameRect, size) = 0 Then
            Return Rectangle.FromLTRB(frameRect.Left, frameRect.Top, frameRect.Right, frameRect.Bottom)
        End If

        Return form.Bounds
    End Function
End Class
