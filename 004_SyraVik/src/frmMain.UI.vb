' Declares the main form's shared types: delay and auto-hide enums, a settings structure, a
' per-node boot-state structure and delegate signatures that pass a CAN byte and an NND byte with
' a value or message. It also holds one routine that offers to install the "Nina" font when the
' checklist control is not using it.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Enum TimeOfDelay
        Slow = 3000
        Normal = 1500
        Fast = 1000
        Fastest = 300
    End Enum

    Private Structure AppSettings_STRUCT
        Dim CAN As Byte
        Dim NND As Byte
        Dim CRIS As Byte
        Dim HEX_file As String
        Dim BOOT_file As String
        Dim HASH_file As String
        Dim FLASHUtil As String
        Dim All As Boolean
        Dim Debug As Boolean
        Dim ViewMess As Boolean
        Dim GoBoot As Boolean
        Dim StartApp As Boolean
    End Structure

    ''' <summary>
    ''' Compares the family name the checklist font actually resolved to with "Nina". Any other name
    ''' makes it ask Yes/No. No leaves everything unchanged; Yes calls GetFontFromResource.
    ''' </summary>
    Private Sub CheckNinaFont()
        If CheckListOBJ.Font.FontFamily.Name <> "Nina" Then
            If MsgBox("Отсутствует необходимый шрифт. Желаете установить его?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            GetFontFromResource()
        End If
    End Sub

    ''' <summary>
    ''' Members start at 1, so a variable left at its default of 0 matches none of them.
    ''' </summary>
    Private Enum ModeAutoHide
        HIDE = 1
        SHOW = 2
        HIDING = 3
    End Enum

    ''' <summary>
    ''' Also starts at 1, so the default 0 is not a named speed.
    ''' </summary>
    Private Enum SpeedOfHiding
        SLOW = 1
        NORMAL = 2
        FAST = 3
        FASTEST = 4
    End Enum

    Public Delegate Sub Delegate_StatusPanelLabel_Text(ByVal str As String)
    Private Structure structBootNND
        Dim NND As Byte
        Dim prevNND As Byte
        Dim index As Integer
        Dim max_value As Integer
        Dim isBooting As Boolean
        Dim autocorrect_counter As Integer
        Dim nextnnd As Byte
    End Structure
    Public Delegate Sub nndBoot_StartBoot_SAFE(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _max As Integer)
    Public Delegate Sub nndBoot_Progress_SAFE(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _value As Integer)
    Public Delegate Sub nndBoot_Finish_SAFE(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
    Public Delegate Sub nndBoot_Message_SAFE(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _mess As String)
    Public Delegate Sub CheckedListBox_NND_Remove_SAFE(ByVal _index As Integer)
    Public Delegate Sub Chip_Connect_SAFE(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _cris As Byte)
    Public Delegate Sub Chip_NameNND_SAFE(ByVal _can As Byte, ByVal _nnd As Byte)
#Region "ChannelCAN"

#End Region
End Class
