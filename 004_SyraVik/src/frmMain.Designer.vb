Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button_CAN_FORM As System.Windows.Forms.Button
    Friend WithEvents sortAllObj As System.Windows.Forms.MenuItem
    Friend WithEvents mnuObjectCloseAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_RemoteUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents miFirmwarePack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpenNNDdir As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SetTime As System.Windows.Forms.MenuItem

End Class
