Imports System.IO

''' <summary>
''' A CAN log read for ctrlAnalizer: 16-byte records as the gateway sends them and as 001's .CAN
''' files hold them. Byte 0 is the CRC-8 of bytes 1-15 (records failing it are skipped); bits 18-27
''' of the first word hold the millisecond of the second and bits 28-31 the DLC code. DLC 14 is a
''' time record with Unix seconds in bytes 4-7; other records up to a remote frame (9) are messages
''' with the id in bytes 4-7 and the data in bytes 8-15.
''' </summary>
Public Class clsReadFile

    Public Structure MESS_FILE
        Dim ms As Integer       ' from the start of the recording
        Dim id As UInt32
        Dim data() As Byte
    End Structure

    ''' <summary>Reading progress in percent; 101 once the file is read.</summary>
    Public Event evProcessFileIO(ByVal _percent As Integer)

    Private Const REC_LEN As Integer = 16
    Private Const DLC_TIME As Integer = 14

    Private mMess() As MESS_FILE = New MESS_FILE() {}
    Private mSEC() As Integer = New Integer() {0}
    Private mCountMess As Integer = 0
    Private mTimeNull As DateTime

    ''' <summary>Reads _file; False when it cannot be read.</summary>
    Public Function Open(ByVal _file As String) As Boolean
        Dim buf() As Byte
        Try
            buf = File.ReadAllBytes(_file)
        Catch ex As Exception
            Return False
        End Try
        mTimeNull = File.GetLastWriteTime(_file)
        Dim list As New List(Of MESS_FILE)(buf.Length \ REC_LEN)
        Dim unix0 As Long = -1, sec As Long = 0, prevMs As Integer = 0, percent As Integer = -1
        For off As Integer = 0 To buf.Length - REC_LEN Step REC_LEN
            If buf(off) <> CalculateCRC8_TAB(buf, 0, off + 1, REC_LEN - 1) Then Continue For
            Dim dlc As Integer = buf(off + 3) >> 4
            If dlc = DLC_TIME Then
                Dim unix As Long = BitConverter.ToUInt32(buf, off + 4)
                If unix0 < 0 Then
                    unix0 = unix
                    mTimeNull = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(unix).ToLocalTime
                End If
                sec = unix - unix0
                prevMs = 0
                Continue For
            End If
            If dlc > CAN_DLC.CANDLC_CAN_REMOTE Then Continue For
            Dim msec As Integer = CInt((BitConverter.ToUInt32(buf, off) >> 18) And 1023UI)
            ' The millisecond counter wrapped without a time record: the next second began.
            If msec < prevMs Then sec += 1
            prevMs = msec
            Dim m As New MESS_FILE
            m.ms = CInt(sec * 1000 + msec)
            m.id = BitConverter.ToUInt32(buf, off + 4) And &H1FFFFFFFUI
            ReDim m.data(7)
            Array.Copy(buf, off + 8, m.data, 0, 8)
            list.Add(m)
            If off * 100L \ buf.Length <> percent Then
                percent = CInt(off * 100L \ buf.Length)
                RaiseEvent evProcessFileIO(percent)
            End If
        Next
        mCountMess = list.Count
        ' One empty record after the last: ctrlAnalizer reads up to index CountMess.
        Dim last As New MESS_FILE
        ReDim last.data(7)
        list.Add(last)
        mMess = list.ToArray
        Dim countSec As Integer = If(mCountMess = 0, 0, mMess(mCountMess - 1).ms \ 1000 + 1)
        ReDim mSEC(countSec)
        Dim idx As Integer = 0
        For s As Integer = 0 To countSec
            While idx < mCountMess AndAlso mMess(idx).ms < s * 1000
                idx += 1
            End While
            mSEC(s) = idx
        Next
        RaiseEvent evProcessFileIO(101)
        Return True
    End Function

    Public ReadOnly Property ArrayMess(ByVal _idx As Integer) As MESS_FILE
        Get
            Return mMess(_idx)
        End Get
    End Property

    ''' <summary>Index of the first message at or after second _sec (CountMess past the end).</summary>
    Public ReadOnly Property ArraySEC(ByVal _sec As Integer) As Integer
        Get
            Return mSEC(_sec)
        End Get
    End Property

    Public ReadOnly Property CountMess() As Integer
        Get
            Return mCountMess
        End Get
    End Property

    Public ReadOnly Property CountSEC() As Integer
        Get
            Return mSEC.Length - 1
        End Get
    End Property

    ''' <summary>Time of the first time record (else the file's write time).</summary>
    Public ReadOnly Property TimeNull() As DateTime
        Get
            Return mTimeNull
        End Get
    End Property

End Class
