Imports System.Runtime.InteropServices

Public Module modFileSOCK

  <StructLayout(LayoutKind.Explicit, Size:=FS_HEAD_LEN)>
  Public Structure FS_HEAD
    <FieldOffset(0)> Dim pd As Byte
    <FieldOffset(1)> Dim pc As Byte
    <FieldOffset(2)> Dim comm As FS_COMM
    <FieldOffset(3)> Dim mask As FS_MASK

    <FieldOffset(4)> Dim info As UInt32
    <FieldOffset(8)> Dim len As UInt16 'lenght data & CRC (if use), not include head

  End Structure
  Public Enum FS_FAZA
    INIT = 0
    CONNECTING = 1
    CONNECT_OK = 2
    BUSY = 3
    SLEEP = 4
    OPEN = 5
    READ = 6
    WRITE = 7
    DELETE = 8
    DISCONNECTING = -1

  End Enum
  Public Enum FS_COMM As Byte
    OK = &H0
    FS_COMM_NULL = OK 'keep-alive answer, nothing to do
    '-----------------------------------------------------------------------------
    CONNECT = &H1
    INFO_ALL = &H3
    INFO_VERSION = &H4
    INFO_HW = &H5
    FS_COMM_NV_PAGE0 = &H8
    FS_COMM_NV_PAGE1 = &H9
    FS_COMM_NV_PAGE2 = &HA
    FS_COMM_NV_PAGE3 = &HB
    '-----------------------------------------------------------------------------
    'Тулько запрос структуры файлы и запись тольков FLASH -го
    CRC = &HF
    ALL_FILE_MASK = &H10
    DIR_FILE_MASK = &H11
    '-----------------------------------------------------------------------------
    READ_FILE = &H20
    READ_BLOCK = &H21 'read request M.Len bytest, M.Offs
    '-----------------------------------------------------------------------------
    WRITE_FILE = &H40 'open / append file
    WRITE_BLOCK = &H41
    '-----------------------------------------------------------------------------
    DELETE_FILE = &H80 'Удаление файла

    '-----------------------------------------------------------------------------
    FS_COMM_SET_LAN_NAME = &H90 'имя модуля
    FS_COMM_SET_LAN_ALL = &H91 'ФАЙЛ COMMON все параметры локальной сети IP PASS GATEWAY время сна
    '-----------------------------------------------------------------------------
    FS_COMM_SET_GPRS_ALL = &H94 'ФАЙЛ GPRS_ALL PARAM COMMON_GPRS APN, PASS, USER, PING
    '-----------------------------------------------------------------------------
    FS_COMM_SET_CAN_ALL = &H96 'ФАЙЛ CAN_ALL PARAM COMMON_CAN  SPEED CAN BAUD
    '-----------------------------------------------------------------------------
    FS_COMM_SET_FIRMWARE = &H98 'Запись прошивки SRAM
    FS_COMM_FW_UPDATE_FORCE = &HC0 'Обновление FlAsH из SRAm принудительное
    FS_COMM_FW_UPDATE_SOFT = &HC1 'Обновление FlAsH из SRAm при нулевом напряжении
    FS_COMM_CAN_CRIS_REQUEST = &HCF
    FS_COMM_SET_GPS_SLOT0 = &HD0
    FS_COMM_SET_GPS_SLOT1 = &HD1
    FS_COMM_SET_GPS_SLOT2 = &HD2
    FS_COMM_SET_GPS_SLOT3 = &HD3

    '-----------------------------------------------------------------------------
    FS_COMM_SET_GPS_ALL = &HDF 'ФАЙЛ GPS_ALL PARAM GPS_GONNECTION 1-4
    '-----------------------------------------------------------------------------
    FS_COMM_SET_GSM_SLOT0 = &HE0 'обращение к первому файлу слоту GSM
    FS_COMM_SET_GSM_SLOT1 = &HE1 'обращение к второму файлу слоту GSM
    FS_COMM_SET_GSM_SLOT2 = &HE2 'обращение к третьему файлу слоту GSM
    FS_COMM_SET_GSM_SLOT3 = &HE3 'обращение к четвертому файлу слоту GSM
    FS_COMM_SET_GSM_ALL = &HEF ' ФАЙЛ GSM_ALL PARAM GSM_GONNECTION 1 - 4

    '-----------------------------------------------------------------------------
    FS_COMM_SAVE_AS_DEFAULT = &HF0 'Закрепить настройки в постоянную память
    FS_COMM_LOAD_DEFAULT = &HF1 'Перезагрузить DEFAULT из постоянной памяти
    FS_COMM_LOAD_FACTORY = &HF2 'Перезагрузить FABRICK из постоянной памяти

    '-----------------------------------------------------------------------------
    FS_COMM_RESTART = &HF3 'Перезагрузить модуль
    FS_COMM_FORMAT = &HF4 'Форматировать диск

    '-----------------------------------------------------------------------------
    ABORT = &HFE 'Отмена оперций

    '-----------------------------------------------------------------------------
    DISCONNECT = &HFF

  End Enum
  Enum FS_MASK As Byte
    OK = 0
    REQUEST = 1
    CONTINUE_ = 2 'сontunue
    UPDATE = 4
    CONFIRM = 8
    '-----------------------------------------------------------------------------
    BUSY = &H80
    ERROR_ = 64  'END OPERATION (and erorr)
    SKIP = &HC0
    WAIT = &H20
  End Enum

  Enum FS_ERROR
    FS_OK = 0

    FS_ERR_ANSWER = 1 'no answer
    '-----------------------------------------------------------------------------
    FS_ERR_UNKNOWN_COMMAND = 10
    FS_ERR_UNSUPPORT_COMMAND = 11
    FS_ERR_HEADER = 12
    FS_ERR_DATA_LEN = 13
    FS_ERR_FAZA = 14
    FS_ERR_FILE = 15
    FS_ERR_CRC = 16

  End Enum

  Friend Const FS_BYTE_DIVIDER As Byte = &H7C '"|"
  Friend Const FS_RS As Byte = FS_BYTE_DIVIDER 'frame marker: head.pd and the byte after the data
  Friend Const FS_HEAD_LEN As Byte = 10

  Friend Const FS_SECTOR_LEN As Integer = 512 'size sector for flush
  Friend Const FS_BLOCK_LEN As Integer = 512 'size block i/o to sram
  Friend Const FILE_NAME_FIRMWARE As String = "FA000000.BIN"

  Friend Const TIME_CONN_TICK As Integer = 10000

End Module
