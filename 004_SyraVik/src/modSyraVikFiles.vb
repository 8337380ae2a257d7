''' <summary>
''' Declares the vocabulary of a file-system exchange: operation phases, error codes, records for a
''' drive, a file-type mask, an open file and a directory entry, and the command codes of stream
''' messages. Only types are declared here, so these values shape data that other code fills and
''' compares. Because the enum members are fixed numbers, changing one changes every comparison made
''' against it.
''' </summary>
Public Module modSyraVikFiles
  ''' <summary>
  ''' Values are grouped in ranges with gaps: 1 to 3 list disks, types and files; 6 to 8 query
  ''' sizes; 10 to 13 are the open modes; 15 to 18 act on an open file; 20 and 21 move blocks; 25
  ''' checks a CRC. WAIT at 0 is also the value of an unset variable.
  ''' </summary>
  Public Enum CFS_FAZA
    WAIT = 0
    '-----------------------------------------------------------------------------
    DIR_DISKS = 1
    DIR_TYPES = 2
    DIR_FILES = 3
    '-----------------------------------------------------------------------------
    DIR_SIZE = 6
    DIR_FREE = 7
    DIR_QUOTE = 8
    '-----------------------------------------------------------------------------
    FILE_OPEN_R = 10 'read
    FILE_OPEN_W = 11 'create
    FILE_OPEN_A = 12 'append
    FILE_OPEN_M = 13 'modify
    '-----------------------------------------------------------------------------
    FILE_CLOSE = 15
    FILE_DELETE = 16
    FILE_RENAME = 17
    FILE_FLUSH = 18
    '-----------------------------------------------------------------------------
    BLOCK_READ = 20
    BLOCK_WRITE = 21
    '-----------------------------------------------------------------------------
    BLOCK_CRC = 25
  End Enum
  ''' <summary>
  ''' Every value lies between 0 and 255, so a code fits in one byte; OK is 0, the value of an unset
  ''' variable.
  ''' </summary>
  Public Enum CFS_ERROR
    OK = 0
    '-----------------------------------------------------------------------------
    ERROR_ANSWER = 1 'no answer
    TO_DIR_DISKS = 2
    TO_DIR_TYPES = 3
    TO_DIR_FILES = 4
    '-----------------------------------------------------------------------------
    TO_FILE_OPEN = 5
    TO_FILE_CLOSE = 6
    TO_FILE_DELETE = 7
    TO_FILE_RENAME = 8
    TO_FILE_FLUSH = 9
    '-----------------------------------------------------------------------------
    TO_BLOCK_READ = 20
    TO_BLOCK_WRITE = 21
    '-----------------------------------------------------------------------------
    ERROR_DRIVE = 30 'error spiFlash status, wrong Key,...
    '-----------------------------------------------------------------------------
    ERROR_OPERATION_DRIVE = 40
    ERROR_OPERATION_MODE = 41
    ERROR_OPERATION_FILE = 42
    ERROR_OPERATION_RESULT = 43
    '-----------------------------------------------------------------------------
    ERROR_FAZA = 50 'not may operate
    '-----------------------------------------------------------------------------
    ERROR_PATH_READ = 55
    ERROR_PATH_WRITE = 56
    '-----------------------------------------------------------------------------
    ERROR_BLOCK_LEN = 60
    ERROR_BLOCK_OFFSET = 61
    '-----------------------------------------------------------------------------
    ERROR_BLOCK_CRC = 80
    '-----------------------------------------------------------------------------
    ERROR_DLC = 200
    ERROR_UNKNOWN = 255
  End Enum
  ''' <summary>
  ''' The reference-type fields extn and quotes start as Nothing in a new instance.
  ''' </summary>
  Public Structure CFS_DRIVE
    Dim size As UInt32 'disk size (all)
    Dim free As UInt32 'disk free (unformat)
    Dim files As UInt16
    Dim id As Byte
    Dim later As Char
    Dim extn As String
    Dim quotes() As Byte
    '-----------------------------------------------------------------------------
    Dim page_wr As Short
    Dim page_rd As Short
    '-----------------------------------------------------------------------------
    Dim max_tasks As Byte
    Dim free_tasks As Byte
    Dim max_sort As Byte
    '-----------------------------------------------------------------------------
    Dim status As Byte
    Dim version As UInt16
  End Structure

  Public Structure CFS_EXTN
    Dim id_disk As Integer
    Dim id_type As Integer
    Dim files As UInt32
    Dim mask As String
  End Structure

  ''' <summary>
  ''' As a structure it is copied on assignment, so updating offset or block_pos on a copy leaves
  ''' the original unchanged.
  ''' </summary>
  Public Structure CFS_FILE
    Dim drive As Byte
    Dim hndl As Byte
    Dim mode As String 'r/w/a/append
    '-----------------------------------------------------------------------------
    Dim name As String
    Dim path As String
    Dim size As UInt32 'file size
    Dim offset As UInt32 'file offset
    Dim msgs As UInt32
    Dim CRC As UInt32
    ''' <summary>
    ''' UInt16 limits a block length to 65535 bytes.
    ''' </summary>
    Dim block_len As UInt16
    Dim block_pos As UInt16
    '-----------------------------------------------------------------------------
    Dim refresh As Boolean 'File refresh
  End Structure
  Public Structure CFS_DIR
    Dim id As Integer
    Dim name As String
    Dim size As UInt32
    Dim time As Date
  End Structure

  ''' <summary>
  ''' Friend limits these codes to this assembly. Every command code lies in &amp;H20 to &amp;H2F,
  ''' where bit &amp;H10 is clear, so MaskAnswer can be combined with any of them without producing
  ''' another command's value.
  ''' </summary>
  Friend Enum mesSyraVikStream
    'CMD----------------------------------------------------------------------------
    FileDrive = &H20 'Команда работы с дисками (содержимое, освобождение, форматирование ...)
    '-----------------------------------------------------------------------------
    FileExtentions = &H21
    '-----------------------------------------------------------------------------
    FileSize = &H23 'Команда работы с файлами содержание размер добавление и т.д.
    FileFree = &H24 'Команда работы с файлами содержание размер добавление и т.д.
    FileQuote = &H25 'Команда работы с файлами содержание размер добавление и т.д.
    FileOperation = &H28 'Команда работы с файлами содержание размер добавление и т.д.
    FileBlock = &H29 'Команда работы с файлами содержание размер добавление и т.д.
    FileData = &H2A
    '-----------------------------------------------------------------------------
    FileDir = &H2C
    FileDefrag = &H2D
    FileCheck = &H2E 'монтировать диск (таблица FAT) + провека и вывод ошибок exemple formating
    FileFormat = &H2F 'Форматировать диск drive
    '-----------------------------------------------------------------------------
    MaskAnswer = &H10
  End Enum

End Module
