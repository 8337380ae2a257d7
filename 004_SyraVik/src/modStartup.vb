Imports System.Threading.Timer
Imports System.Xml.Linq

Public Module modStartUp

#Region " Types "

#Region " Registry Var "

    '--------------------------------------
    ' VARIABLES
    '--------------------------------------
    Friend PATH_APP As String
    Friend FOLDER_DB As String
    Friend AppName As String
    Friend DBName As String
    Friend isDeveloper As Boolean = True
    Friend gCHARSET As Byte = 204
    ''' <summary>
    ''' Same separator value as modSocket's private constant of that name.
    ''' </summary>
    Friend char_def As Char = "|"c
    Friend char_slash As Char = "•"c
    Friend char_cont As Char = "…"c

#End Region

#Region " Variables "

    '--------------------------------------
    '--------------------------------------
    Friend bDispose As Boolean = False
    '--------------------------------------
    Friend appOpacity As Double = 0.5
    '--------------------------------------
    Friend xdocfilename As String = "Registry.xml"
    '--------------------------------------
    Friend xdocDBfilename As String = "TBus-5.0.xml"
    Friend xdocDBScheme As String = "TBus-5.0.xsd"
    '--------------------------------------
    Friend xdoc As XDocument
    Friend xdocDB As XDocument
    '--------------------------------------
    ' message names (frmMessages, frmSendMessage) and SAE J1939 PGN names: Table/Message/Element
    Friend xdocMessDBfilename As String = "MessDB.xml"
    Friend xdocPGNDBfilename As String = "PGNDB.xml"
    Friend xdocMessDB As XDocument
    Friend xdocPGNDB As XDocument
    '--------------------------------------
    Friend command_X As Byte
    Friend command_Y As Byte
    '--------------------------------------
    Public WithEvents evCAN As New clsEventsCAN
    Public WithEvents evTASK As New clsEventsTASK
    '--------------------------------------
    Friend isStartOK As Boolean = True
    Friend bShow As Boolean = False
    ''' <summary>
    ''' Used as the SynchronizingObject of the process started by RESTART. The setters of
    ''' isViewMess, isAll, isGoBoot, isStartApp and isFiltrLOG dereference it without a Nothing
    ''' check, so it must be set before any of them is assigned.
    ''' </summary>
    Friend StartForm As frmMain
    Friend TrayForm As New frmStartPrg
    Friend border As Integer = 4
    ''' <summary>
    ''' Window border thickness per axis, the frame border plus the plain border, read once when the
    ''' module initializes.
    ''' </summary>
    Friend border_frame_w As Integer = SystemInformation.FrameBorderSize.Width + SystemInformation.BorderSize.Width
    Friend border_frame_h As Integer = SystemInformation.FrameBorderSize.Height + SystemInformation.BorderSize.Height
    Private byteRet As Byte
    Friend ToolTipTray As New ToolTip

#End Region

#End Region

#Region " Timers Procedure "

    Private Sub TEST_TEST()

    End Sub

    ''' <summary>
    ''' Has the TimerCallback shape; it clears bConnSOCK, the same flag the socket listener clears
    ''' when its thread ends.
    ''' </summary>
    Private Sub OnTimerEXIT(ByVal State As Object)
        bConnSOCK = False
    End Sub

    Private Sub OnTimerStartCAN(ByVal State As Object)

        bTimeOut = True

    End Sub

#End Region

#Region " Forms Control Procedure "

    Public Sub StartForm_Close()
        StartForm.Close()
    End Sub

    ''' <summary>
    ''' A topmost form is always activated. Otherwise bShow chooses between activating the form and
    ''' sending it behind other windows.
    ''' </summary>
    Public Sub StartForm_Visible(ByVal _show As Boolean)
        If Not StartForm.TopMost Then
            If bShow Then
                StartForm.Activate()
            Else
                StartForm.SendToBack()
                StartForm.SendToBack()
            End If
        Else
            StartForm.Activate()
        End If
    End Sub

#End Region

#Region " App Property "

    Friend bBysy As Boolean
    ''' <summary>
    ''' Both the getter and the setter refresh the tray icon through ToggleImageSelect. The setter
    ''' also disables StartForm while busy and skips that step while StartForm is still Nothing.
    ''' </summary>
    Public Property isBusy As Boolean
        Get
            isBusy = bBysy
            TrayForm.ToggleImageSelect(0, EventArgs.Empty)
        End Get
        Set(value As Boolean)
            bBysy = value
            TrayForm.ToggleImageSelect(0, EventArgs.Empty)
            If StartForm IsNot Nothing Then
                StartForm.Enabled = Not value
            End If
        End Set
    End Property

    Friend bDebug As Boolean
    Public Property isDebug As Boolean
        Get
            Return bDebug
        End Get
        Set(value As Boolean)
            ' Keeps tray menu item 3's check mark in step with the flag.
            bDebug = value
            TrayForm.mnuItms(3).Checked = value
        End Set
    End Property

    Friend bViewMess As Boolean
    Public Property isViewMess As Boolean
        Get
            Return bViewMess
        End Get
        Set(value As Boolean)
            ' Mirrors the flag to tray menu item 2 and to the form's checkbox.
            bViewMess = value
            TrayForm.mnuItms(2).Checked = value
            StartForm.CheckBox_ViewMess.Checked = value
        End Set
    End Property

    Friend bAll As Boolean
    Public Property isAll As Boolean
        Get
            Return bAll
        End Get
        Set(value As Boolean)
            bAll = value
            ' Once the All checkbox is set, its CheckState is copied to every NND entry, so True
            ' checks them all and False clears them all.
            StartForm.CheckBox_All.Checked = value
            For _j As Integer = 0 To StartForm.CheckedListBox_NND.Items.Count - 1
                StartForm.CheckedListBox_NND.SetItemCheckState(_j, StartForm.CheckBox_All.CheckState)
            Next
        End Set
    End Property

    Friend bGoBoot As Boolean
    Public Property isGoBoot As Boolean
        Get
            Return bGoBoot
        End Get
        Set(value As Boolean)
            bGoBoot = value
            StartForm.CheckBox_GoBoot.Checked = value
        End Set
    End Property

    Friend bStartApp As Boolean
    Public Property isStartApp As Boolean
        Get
            Return bStartApp
        End Get
        Set(value As Boolean)
            bStartApp = value
            StartForm.CheckBox_StartApp.Checked = value
        End Set
    End Property

    Friend bFiltrLOG As Boolean
    Public Property isFiltrLOG As Boolean
        Get
            Return bFiltrLOG
        End Get
        Set(value As Boolean)
            ' The NND, CRIS and message filter controls can be used only while log filtering is
            ' on.
            bFiltrLOG = value
            StartForm.CheckBox_FiltrLOG.Checked = value
            StartForm.CheckBox_FiltrNND.Enabled = value
            StartForm.CheckBox_FiltrCRIS.Enabled = value
            StartForm.ComboBox_FiltrMess.Enabled = value
        End Set
    End Property

#End Region

#Region " CAN and NND Type's "

#Region " CAN Type "

    Friend Const MAX_CAN As Integer = 4
    Friend Const MAX_NND As Integer = 255
    Friend arrNNDopen(,) As Integer
    Public Structure strucCAN
        Dim arrNND() As strucNND
    End Structure
    Friend g_SW As System.IO.StreamWriter
    Friend arrCAN() As strucCAN

#End Region

#Region " NND Type "

    Public Structure strucNND

        ' Идентификационные данные
        Dim NND As Byte ' Номер контроллера
        Dim SerialStr As String ' Серийный номер контроллера
        Dim Name As String ' Имя контроллера
        Dim idManuf As Byte ' Id. производителя
        Dim idMCU As Byte ' идентификатор процессора в контроллере
        Dim OBJs As Byte ' количество объектов в контроллере
        Dim OBJmodel As Byte
        ' Информация о Bootloader
        Dim idAPP As Byte
        Dim idModel As Byte ' Model Code
        Dim ADC_bit As Byte ' Разрядность АЦП
        Dim DAC_bit As Byte ' Разрядность ЦАП
        Dim ClkSYS As Integer ' Системная тактовая частота контроллера в Гц
        Dim ClkOBJ As Integer ' Тактовая частота объекта в Гц
        Dim CharSet As Byte
        Dim AppInfo As String
        Dim BootInfo As String
        Dim PCB_Type As String
        Dim PCB_Code As String
        Dim PCB_Rev As String

        ' Служебные данные
        Dim isBooting As Boolean ' Процесс стирания FLASH в момент загрузки
        Dim KeepBoot As Boolean ' Ждать загрузчик
        Dim ReturnAPP As Boolean ' ожидание ответа

        Dim pageFlash As Integer

        ' Фильтрация
        Dim Filter_NND As Boolean ' Выводить сообщения
        Dim Filter_OBJ() As Boolean ' Выводить сообщения от объекта

        ' OBJ
        Dim TimeTick As Long ' Время последнего запроса CAL_Name
        Dim TickOK As Integer ' Cчетчик сеансов связи с OBJ

        ' Опрос
        Dim ListView As Boolean  ' Опрашивать статусы в списке

        Dim [virtual] As Boolean

        Dim SerialInt As Integer

    End Structure

#End Region


#End Region

End Module
