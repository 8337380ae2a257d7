' Declares module-wide state: screen dimensions read once when the module initializes, fixed
' limits, two byte tables, a collection, and three structures.
Option Explicit On

Imports System.Windows.Forms

Module modAnalizer


    Friend screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
    Friend screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
    ''' <summary>
    ''' This is set from the screen width at initialization, so a 1920-pixel-wide display gives
    ''' 1920; unlike the limits below, it is a variable.
    ''' </summary>
    Friend MAX_ARR_VIEW As Integer = screenWidth

    Friend Const MAX_ANALIZERS As Byte = 4

    Friend Const MAX_OBJ_ANALIZER As Byte = &H1F
    ''' <summary>
    ''' Both this and the limit equal 31, so ANDing keeps the low five bits: 37 And &amp;H1F gives
    ''' 5.
    ''' </summary>
    Friend Const MASK_MAX_OBJ_ANALIZER As Byte = &H1F


    Friend m_ArrTickNND() As Byte = {&HFA, &HDE, &HFC, &HFD, &HD7, &HE0}
    Friend m_ArrPosNND() As Byte = {&HFA, &HDE, &HD7}
    ''' <summary>
    ''' It is declared without New, so it stays Nothing until assigned.
    ''' </summary>
    Friend coll_idAnalizers As Microsoft.VisualBasic.Collection

    Friend Structure ARR_VIEW
        Dim State As ULong
        Dim Change As ULong
        ''' <summary>
        ''' Value and Array are unsized here and stay Nothing until ReDim'd.
        ''' </summary>
        Dim Value() As UShort
        Dim Array() As Single
        Dim Pixel As Integer


    End Structure
    Friend Structure OBJ_TYPE_VIEW
        Dim type As Byte
        Dim line_pos As Byte
        Dim line_count As Byte
        Dim cur_state As Integer
        Dim min_value As Integer
        Dim max_value As Integer
        Dim cur_value As Integer

        Dim min_array As Single
        Dim max_array As Single
        Dim cur_array As Single

    End Structure
    Friend Structure STRUCT_VIEW
        ''' <summary>
        ''' Until set, TimeNull is DateTime.MinValue and TimeALL is zero.
        ''' </summary>
        Dim TimeNull As DateTime
        Dim TimeALL As TimeSpan

        Dim ms_v0 As Integer
        Dim ms_v1 As Integer
        Dim ms_dv As Integer

        Dim ms_c0 As Integer
        Dim ms_c1 As Integer
        Dim ms_dc As Integer

        Dim ms_cc As Integer

    End Structure
End Module
