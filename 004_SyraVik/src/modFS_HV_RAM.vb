Imports System.Runtime.InteropServices

''' <summary>
''' Defines byte-packed layouts for a device identity record, a GPS fix and a GPRS record, plus
''' offsets and lengths of fields in a nonvolatile parameter area. Pack 1 places each field directly
''' after the previous one without padding. The offset constants chain from block to block, so
''' changing one length shifts every field after it.
''' </summary>
Public Module modFS_HV_RAM
    Public Const GPRS_TIME_SEND_MAX As Integer = 10
    Public Const GPRS_TIME_SEND_MIN As Integer = 1

    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=16)>
    Public Structure FS_NND
        Dim nnd As Byte
        Dim cris As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim Serial() As Byte
        Dim idMafacture As Byte
        Dim idMCU As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Dim Name() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim VerAPP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim VerData() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim VerBoot() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim PCB() As Byte

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the unused argument only selects
        ''' this constructor; without it every array field stays Nothing.
        ''' </summary>
        Public Sub New(dummy as Integer)
            Serial = New Byte(3) {}
            Name = New Byte(7) {}
            VerAPP = New Byte(3) {}
            VerData = New Byte(3) {}
            VerBoot = New Byte(3) {}
            PCB = New Byte(3) {}
        End Sub

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=20)>
    Public Structure FS_GPS
        Dim sb As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Dim UTC() As Byte
        Dim PosQualSat As Byte
        ''' <summary>
        ''' With Pack 1 the offsets are sb 0, UTC 1 to 6, PosQualSat 7, Latitude 8, Longitude 12,
        ''' HDOP 16, Speed 17 and Vector 18 to 19, filling the 20 declared bytes.
        ''' </summary>
        Dim Latitude As Single
        Dim Longitude As Single
        Dim HDOP As Byte
        Dim Speed As Byte
        Dim Vector As UInt16

        Public Sub New(dummy as Integer)
            UTC = New Byte(5) {}
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=276)>
    Public Structure FS_GPRS_MAX 'max size 276 bytes
        Dim GPS As FS_GPS

        Dim id As UInt32
        Dim len As Byte
        Dim temp As Byte
        Dim Ubat As UInt16
        ''' <summary>
        ''' 62 four-byte words give 248 bytes; adding the 20-byte GPS block and the 8 bytes of id,
        ''' len, temp and Ubat gives the declared 276.
        ''' </summary>
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=62)> Dim data() As UInt32

        Public Sub New(dummy as Integer)
            ' The nested GPS field is default-initialised, so the FS_GPS constructor never runs
            ' and its UTC array has to be allocated here.
            GPS.UTC = New Byte(5) {}
            data = New UInt32(61) {}
        End Sub
    End Structure

    Public Const NV_BASE_ADDR As Integer = 0

    Public Const nv_hw As Integer = 52 'locate hardware structure like GSM, GPRS, GPS, et.c
    ''' <summary>
    ''' Each mask is a distinct bit, so hardware options can be combined with Or and tested with
    ''' And.
    ''' </summary>
    Public Const MASK_HW_NULL As Integer = 0
    Public Const MASK_HW_SD As Integer = 1
    Public Const MASK_HW_CAN_SOCK As Integer = 2
    Public Const MASK_HW_CAN_GPRS As Integer = 4
    Public Const MASK_HW_GSM As Integer = 16
    Public Const MASK_HW_FILE_SOCK As Integer = 256
    Public Const MASK_HW_FILE_GPRS As Integer = 512

    Public Const nv_gprs_apn As Integer = 56
    Public Const nv_gprs_user As Integer = nv_gprs_apn + 24
    ''' <summary>
    ''' User starts at 56 + 24 = 80 and password at 96; 96 + 16 = 112, where the CAN socket fields
    ''' begin.
    ''' </summary>
    Public Const nv_gprs_pass As Integer = nv_gprs_user + 16
    Public Const GPRS_APN_LEN As Integer = 24
    Public Const GPRS_USER_LEN As Integer = 16
    Public Const GPRS_PASS_LEN As Integer = 16

    Public Const nv_can_sock_ip As Integer = 112
    Public Const nv_can_sock_pr As Integer = nv_can_sock_ip + 4
    Public Const nv_can_gprs_ip As Integer = nv_can_sock_pr + 4
    Public Const nv_can_gprs_pr As Integer = nv_can_gprs_ip + 4

    Public Const nv_ip As Integer = &H80
    Public Const nv_pass As Integer = &H94
    Public Const OFFSET_NV_PASS As Integer = &H94
    Public Const LEN_NV_PASS As Integer = 12
    Public Const nv_name As Integer = &HA0
    Public Const LEN_NV_NAME As Integer = 16
    Public Const nv_serial As Integer = &HB0
    Public Const LEN_NV_SERIAL As Integer = 16

    'grammar structure for GPS, also use for Accelerometers
    'total size 16 bytes
    Public Const nv_gps1_en As Integer = &HC0
    Public Const nv_gps1_ip As Integer = &HC4
    Public Const nv_gps1_port As Integer = &HC8
    Public Const nv_gps1_mm As Integer = &HCC
    ''' <summary>
    ''' Four 16-byte slots starting at &amp;HC0 span 64 bytes and end at &amp;H100, where the GSM
    ''' slots begin.
    ''' </summary>
    Public Const SIZE_NV_GPS_GONN As Integer = 16
    'offset as we address with 'i' = 0, 1,2,3
    Public Const nv_gsm1_en As Integer = &H100
    Public Const nv_gsm1_name As Integer = 260
    Public Const nv_gsm1_phone As Integer = 272
    ''' <summary>
    ''' The 12-byte name at 260 ends at 272 and the 16-byte phone ends at 288, which is 256 + 32;
    ''' four slots reach &amp;H180, the file socket address.
    ''' </summary>
    Public Const SIZE_NV_GSM_ALL As Integer = 32 'size fromn top to bottom of structure , calc offset
    Public Const SIZE_NV_GSM_NAME As Integer = 12
    Public Const SIZE_NV_GSM_PHONE As Integer = 16

    'FileSoket_MAN
    Public Const nv_file_sock_ip As Integer = &H180
    Public Const nv_file_sock_pr As Integer = &H184

    'UserSoket_MAN
    Public Const nv_user_sock_ip As Integer = &H188
    Public Const nv_user_sock_pr As Integer = &H18C

    Public Const NV_ADR_STRUCT_GPRS As Integer = &H600 'structure GPRS at SRAM as ordinary protocols NOT USE
End Module
