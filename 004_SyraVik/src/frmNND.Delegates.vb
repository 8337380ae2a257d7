Partial Public Class frmNND
    ' Marshal the CAN reply and status text handlers to the UI thread (Invoke).
    Private Delegate Sub evCAN_MessInfo_UPDATE_SAFE(ByVal _id As Integer, ByVal _data As Byte())
    Private Delegate Sub DELEGATE_ToolStripStatusLabel_NND_Text(ByVal _str As String)
End Class
