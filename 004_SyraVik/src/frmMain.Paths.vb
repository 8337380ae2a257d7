Partial Public Class frmMain
    ' The APP hex path of the node being built (arrFWfile copies Path_APP_NND into App_hex).
    Private Path_APP_NND As New Label
    Private App_hex As New Label
End Class
