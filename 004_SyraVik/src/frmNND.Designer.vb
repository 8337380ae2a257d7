Partial Class frmNND
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip_NND As StatusStrip
    Friend WithEvents ToolStripProgressBar_NND As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel_NND As ToolStripStatusLabel
    Friend WithEvents ChB_OnTop As CheckBox
    Friend WithEvents ChB_Transparent As CheckBox
    Friend WithEvents TabPage_Devices As TabPage
    Friend WithEvents GroupBox_Devices As GroupBox
    Friend WithEvents CheckedListBox_Devices As CheckedListBox
    Friend WithEvents Button_PathBIN As Button
    Friend WithEvents Label_Device_PathBIN As Label
    Friend WithEvents Label_Path As Label
    Friend WithEvents TabPage_BOOT As TabPage
    Friend WithEvents GroupBox_Boot As GroupBox
    Friend WithEvents tbBootRemark As TextBox
    Friend WithEvents mtbBootDate02 As MaskedTextBox
    Friend WithEvents mtbBootDate01 As MaskedTextBox
    Friend WithEvents mtbBootAppInfo As MaskedTextBox
    Friend WithEvents MaskedTextBox_BootVer As MaskedTextBox
    Friend WithEvents mtbBootMN As MaskedTextBox
    Friend WithEvents mtbBootRevHW As MaskedTextBox
    Friend WithEvents mtbBootCode As MaskedTextBox
    Friend WithEvents Label_BootDate2 As Label
    Friend WithEvents Label_BootDate1 As Label
    Friend WithEvents Label_BootAppInfo As Label
    Friend WithEvents Label_BootVer As Label
    Friend WithEvents mtbBootType As MaskedTextBox
    Friend WithEvents Label_BootMN As Label
    Friend WithEvents Label_BootRev As Label
    Friend WithEvents Label_BootCode As Label
    Friend WithEvents Label_BootType As Label
    Friend WithEvents cbBootHW As ComboBox
    Friend WithEvents btnGoBootAPP As Button
    Friend WithEvents btnBootEvent As Button
    Friend WithEvents chbKeepBoot As CheckBox
    Friend WithEvents chbBootDeveloper As CheckBox
    Friend WithEvents TabPage_ISP As TabPage
    Friend WithEvents GroupBox_ISP As GroupBox
    Friend WithEvents DataGrid_XAF As DataGrid
    Friend WithEvents ComboBox_NND As ComboBox
    Friend WithEvents ComboBox_CRIS As ComboBox
    Friend WithEvents Button_MCU_ERASE As Button
    Friend WithEvents Button_MCU_INIT As Button
    Friend WithEvents CheckBox_ISP_ON As CheckBox
End Class
