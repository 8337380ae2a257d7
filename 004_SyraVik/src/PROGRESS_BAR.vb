''' <summary>Result codes of background work (frmMain.CheckVersion: W_ERR when the check failed).</summary>
Public Enum PROGRESS_BAR
    W_ERR = -1
End Enum
