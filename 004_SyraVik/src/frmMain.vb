' Holds the main window's state: its menu items, a byte array for file data, layout and auto-hide
' timing fields, and two Win32 functions imported from user32.dll. The imported functions and the
' WM_NCLBUTTONDOWN and HT_CAPTION constants fit the common Windows sequence. In it, mouse capture
' is released and a non-client button-down on the caption is sent, so a press elsewhere on the
' window starts a window move.
Imports System.Threading
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem_ChipModeSmart As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_ChipInitClear As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Mess_Send_FirmwareUpgrade As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_SetTimeAPP As MenuItem
#End Region

#Region "Members"

    Dim arrFile() As Byte
    Dim strToolTip As String

    Private valid_check As Boolean
    Private keepBootAllNND As Boolean

    Private nndcount As Integer

    Private not_correct_nnd As structBootNND

    Friend CheckListOBJ_messHandle As Integer

#End Region

#Region "Constants"
    Const ALL_CANs As Integer = 4
#End Region

#Region "Class Fields"

    Private width_area As Integer
    Private width_wo_border As Integer
    'Current form width
    Private current_width As Integer

    'Form can be resize flag
    Private can_resize As Boolean

    Private ControlOBJ_position_top As Integer
    Private ControlOBJ_position_left As Integer

    'spacing between NODE list window and form border

#End Region

#Region "Const"
    ''' <summary>
    ''' 161 is the Win32 WM_NCLBUTTONDOWN message number, and 2 is the HTCAPTION hit-test code, so a
    ''' button-down sent with these values is handled as a press on the title bar.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = 161
    Private Const HT_CAPTION As Integer = 2
#End Region

#Region "Enum"

#End Region

#Region "iniFile"

    Private AppSettings As AppSettings_STRUCT

#End Region

#Region "Message Fields"

#End Region

#Region "Toolbar images set"

#End Region


#Region "Mapkey image set"

    Private Const ButtonIndex_APP As Integer = 4
    Private Const BUTTON_SIZE As Integer = 23
#End Region

    'enable refresh nnd form

    Private TOD_HELP As Integer
    Private TOD_VARIABLE As TimeOfDelay
    Private TOD_CONST As TimeOfDelay
    Private SpeedOfHD As SpeedOfHiding
    Private Const TIME_AUTOHIDING As Integer = 7

    Friend WithEvents MyMainMenu As MainMenu

#Region "Constants"
    Private Const MAX_LOG_RECORDS As Int32 = 2000000
#End Region
    'log fields

#Region "New Bars"

    Dim bbvArrRx() As Integer
    Dim bbvArrTx() As Integer

    Dim bbvRange As Rectangle
    Dim tbxRange As Rectangle

#End Region

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' ReleaseCapture frees the mouse capture taken by the click, which needs to happen before the
    ''' caption message is sent, or mouse input stays routed to the clicked control.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseCapture")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function

End Class
