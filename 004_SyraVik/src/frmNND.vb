' Holds the state of a Windows Forms form: byte and integer fields for the selected device, its
' type and the active tab, two change flags, boot information, the form's controls and dialogs,
' and shared UDP listening state. Only declarations live here; the shared initializers are the
' only code that runs.
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports System.IO.Ports
Imports System
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.ComponentModel
Imports osmc
Imports Newtonsoft.Json
Imports System.Threading.Timer
Imports SyraVik.SyraVikEvents
Imports System.Net

Partial Public Class frmNND
    Inherits System.Windows.Forms.Form
    Private mCAN As Byte
    Private mNND As Byte
    Private mCRIS As Byte


    Private mMCU As Byte
    Private mXAF As Byte
    Private mDevice As Integer
    Private mType As Integer
    Private countOBJ As Integer
    Private TypeDevicesCount As Integer
    Private mTAB As Integer
    Private nndfilter As Integer
    'данные и структуры
    Private sqlstr, tempstr As String

    Private valid_check As Boolean  ' ActivList was changed
    Private update_check As Boolean ' ActivList was updated

    'ds.objdef - кастомизация   ВЫПАДАЮЩЕЕ МЕНЮ для ТИПОВ ПРИБОРА

    'данные и структуры BOOT
    Dim bootINFO As BOOT_INFO_STRUCT

    'загрузка данных для ISP MCU   - данные с привязкой к окнам

    Dim cmBoot As ContextMenu
    Friend WithEvents CheckBox_MakeCRC As System.Windows.Forms.CheckBox
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiMemu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Text_NND_Serial As System.Windows.Forms.TextBox
    Friend WithEvents TabPage_Remote As tabSockFiles
    Friend WithEvents chbAutoInit As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageQRScan As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_Port As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_IP As System.Windows.Forms.TextBox
    Friend WithEvents btnListen As System.Windows.Forms.Button
    Friend WithEvents ComboBox_SelectDevice As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a thread-pool thread, so that handler must not touch
    ''' controls directly; its ProgressChanged and RunWorkerCompleted events are raised on the UI
    ''' thread when the worker is started from it.
    ''' </summary>
    Friend WithEvents BW_UDPListner As System.ComponentModel.BackgroundWorker
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label_Status As System.Windows.Forms.Label
    Friend WithEvents Button_Default As System.Windows.Forms.Button
    Friend WithEvents Label_login As System.Windows.Forms.Label
    Friend WithEvents TextBox_Login As System.Windows.Forms.TextBox
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnGoBoot As System.Windows.Forms.Button
    ''' <summary>
    ''' This is a Windows Forms timer, so its Tick handler runs on the UI thread and may update
    ''' controls directly.
    ''' </summary>
    Friend WithEvents TimerRegistration As System.Windows.Forms.Timer

    Private pb_max As Integer
    Private _NowSec As Integer
    Private _Speed As Integer
    Private Const wCol0 = 25
    Private Const wCol1 = 50
    Private Const wCol2 = 25
    Private Const wCol3 = 25
    Private Const wCol4 = 25


    Const TIME_OBJ_SEND = 50    '   таймаут на отправку следующего объекта (object) ( * 1 ms)
    Const TIME_OBJ_NAME = 50    '   таймаут на отправку следующего ИМЯ объекта  ( * 1 ms)
    ''' <summary>
    ''' A System.Threading.Timer fires its callback on a thread-pool thread, so any control access
    ''' from that callback must be marshalled with Invoke.
    ''' </summary>
    Dim objTimer As System.Threading.Timer
    Private Shared listenPort As Integer
    Shared HostIP As IPAddress = IPAddress.Any
    ''' <summary>
    ''' Shared initializers run once, in textual order, when the type is first used. listenPort has
    ''' no initializer and is still 0 then, so groupEP starts on port 0. A later change to
    ''' listenPort does not alter this endpoint.
    ''' </summary>
    Shared groupEP As IPEndPoint = New IPEndPoint(HostIP, listenPort)
    ''' <summary>
    ''' Clients(0) sets the upper bound to 0, so the array starts with exactly one element.
    ''' </summary>
    Shared Clients(0) As STRUCT_client
    Private components As System.ComponentModel.IContainer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuCommon As System.Windows.Forms.ContextMenu
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TabPage_Files As SyraVik.tabSyraVikFiles
End Class
