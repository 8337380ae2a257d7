Module modSysTec
  'Ereignisse
  'Allgemeine Events:
  Public Const USBCAN_EVENT_INITHW As Integer = 0                   'Initialisiert Hardware
  Public Const USBCAN_EVENT_INITCAN As Integer = 1                  'Initialisiert einen CAN
  'Verschiedene Events:
  Public Const USBCAN_EVENT_RECIEVE As Integer = 2                  'Es sind neue Daten im Empfangsbuffer vorhanden
  Public Const USBCAN_EVENT_STATUS As Integer = 3                    'neuen Status auslesen
  'Nach dem Ereignis sollte der Status mittels USBCAN_GetStatus abgefragt werden.
  Public Const USBCAN_EVENT_DEINITCAN As Integer = 4                 'Deinitialisiert einen CAN
  Public Const USBCAN_EVENT_DEINITHW As Integer = 5                  'Deinitialisiert die Hardware
  Public Const USBCAN_EVENT_CONNECT As Integer = 6                    'wird ausgelöst wenn die Hardware
  'angesteckt bzw eingeschaltet wird.
  Public Const USBCAN_EVENT_DISCONNECT As Integer = 7             'wird ausgelöst wenn die Hardware
  'abgesteckt bzw ausgeschaltet wird.
  Public Const USBCAN_EVENT_FATALDISCON As Integer = 8          'wird verwendet für den Disconnect von
  'Plug&Play inkompatibler HW
  'Dieses Event wird als letztes ausgelöst und kann
  'als neuer Startpunkt angesehen werden.

  Public Const USBCAN_MAX_MODULES As Byte = 64   'Maximale Anzahl ansteckbarer Module
  Public Const USBCAN_MAX_INSTANCES As Byte = 64   'Maximalen Anzahl verschiedener Anwendungen
  Public Const USBCAN_ANY_MODULE As Byte = &HFF  'Vordefinierte DeviceNummer um einen
  'USB-CAN Adapter per DLL-Call ansprechen zu
  'können.
  Public Const USBCAN_INVALID_HANDLE As Byte = &HFF  'Ungültiges Handle

  Public Const USBCAN_BAUD_1MBit As Short = 20       '1 Mbit
  Public Const USBCAN_BAUD_800kBit As Short = 22     '800 Kbit
  Public Const USBCAN_BAUD_500kBit As Short = 28     '500 Kbit
  Public Const USBCAN_BAUD_250kBit As Short = 284    '250 Kbit
  Public Const USBCAN_BAUD_125kBit As Short = 796    '125 Kbit
  Public Const USBCAN_BAUD_100kBit As Short = 17199  '100 Kbit
  Public Const USBCAN_BAUD_50kBit As Short = 18223  '50 Kbit
  Public Const USBCAN_BAUD_20kBit As Short = 21295 '20 Kbit
  Public Const USBCAN_BAUD_10kBit As Short = 26415 '10 Kbit
  Public Const USBCAN_BAUD_USE_BTREX As Short = 0 'Zum verwenden des USBCAN_BAUDEX-Parameters
  Public Const USBCAN_BAUD_AUTO As Integer = &HFFFF 'Zum automatischen suchen der Baudrate
  '(USBCAN_BAUD_AUTO ist nur für sehr wenige kleine Netze möglich)

  Public Const USBCAN_BAUDEX_1MBit As Integer = &H20354  '1 Mbit
  Public Const USBCAN_BAUDEX_800kBit As Integer = &H30254  '800 Kbit
  Public Const USBCAN_BAUDEX_500kBit As Integer = &H50354  '500 Kbit
  Public Const USBCAN_BAUDEX_250kBit As Integer = &HB0354  '250 Kbit
  Public Const USBCAN_BAUDEX_125kBit As Integer = &H170354 '125 Kbit
  Public Const USBCAN_BAUDEX_100kBit As Integer = &H170466 '100 Kbit
  Public Const USBCAN_BAUDEX_50kBit As Integer = &H2F0466 '50 Kbit
  Public Const USBCAN_BAUDEX_20kBit As Integer = &H770466 '20 Kbit
  Public Const USBCAN_BAUDEX_10kBit As Integer = &H80770466 '10 Kbit

  Public Const USBCAN_BAUDEX_USE_BTR01 As Integer = 0 'Zum verwenden des USBCAN_BAUD-Parameters
  Public Const USBCAN_BAUDEX_AUTO As Integer = &HFFFFFFFF 'Zum automatischen suchen der Baudrate
  '(USBCAN_BAUD_AUTO ist nur für sehr wenige kleine Netze möglich)

  'CAN-Messages:
  Public Const USBCAN_MSG_FF_STD As Byte = &H0 'Standart Frame
  Public Const USBCAN_MSG_FF_ECHO As Byte = &H20 'Empfangenes Message-Echo (Byte CanId enth?lt angek.)
  Public Const USBCAN_MSG_FF_RTR As Byte = &H40 'Remote-Frame
  Public Const USBCAN_MSG_FF_EXT As Byte = &H80 'Extended-Frame


  'Return-Values:
  'Wichtig! Alle Werte sind Bitcodiert!
  'Eigenschaften des Rückgabewertes beachten!

  Public Const USBCAN_SUCCESSFUL As Byte = &H0
  Public Const USBCAN_ERR As Byte = &H1 '?bergabe der Parameter oder sonstiger Fehler
  Public Const USBCAN_ERRCMD As Byte = &H40
  Public Const USBCAN_WARNING As Byte = &H80
  Public Const USBCAN_RESERVED As Byte = &HC0

  Public Const USBCAN_ERR_RESOURCE As Byte = &H1
  Public Const USBCAN_ERR_MAXMODULES As Byte = &H2
  Public Const USBCAN_ERR_HWINUSE As Byte = &H3
  Public Const USBCAN_ERR_ILLVERSION As Byte = &H4
  Public Const USBCAN_ERR_ILLHW As Byte = &H5
  Public Const USBCAN_ERR_ILLHANDLE As Byte = &H6
  Public Const USBCAN_ERR_ILLPARAM As Byte = &H7
  Public Const USBCAN_ERR_BUSY As Byte = &H8
  Public Const USBCAN_ERR_TIMEOUT As Byte = &H9
  Public Const USBCAN_ERR_IOFAILED As Byte = &HA
  Public Const USBCAN_ERR_DLL_TXFULL As Byte = &HB
  Public Const USBCAN_ERR_MAXINSTANCES As Byte = &HC
  Public Const USBCAN_ERR_CANNOTINIT As Byte = &HD
  Public Const USBCAN_ERR_DISCONECT As Byte = &HE
  Public Const USBCAN_ERR_NOHWCLASS As Byte = &HF
  Public Const USBCAN_ERR_ILLCHANNEL As Byte = &H10

  Public Const USBCAN_ERRCMD_NOTEQU As Byte = &H40 'Befehlsecho ist nicht identisch mit Befehl
  Public Const USBCAN_ERRCMD_REGTST As Byte = &H41 'Register Test-Fehler
  Public Const USBCAN_ERRCMD_ILLCMD As Byte = &H42 'Unbekannter Befehl an FW gesendet
  Public Const USBCAN_ERRCMD_EEPROM As Byte = &H43 'EEPROM hat falsche Prüfsumme oder wurde nicht beschrieben
  Public Const USBCAN_ERRCMD_RESERVED1 As Byte = &H44
  Public Const USBCAN_ERRCMD_RESERVED2 As Byte = &H45
  Public Const USBCAN_ERRCMD_RESERVED3 As Byte = &H46
  Public Const USBCAN_ERRCMD_ILLBDR As Byte = &H47 'Illegales *.BDR File
  Public Const USBCAN_ERRCMD_NOTINIT As Byte = &H48 'Firmware nicht initialisiert! (BDR File Laden oder Neustart)
  Public Const USBCAN_ERRCMD_ALREADYINIT As Byte = &H49 'Firmware bereits initialisiert (Neustart erforderlich)

  Public Const USBCAN_WARN_NODATA As Byte = &H80   'OK, aber kein CMD ausgeführt, da kein Befehl anlag
  Public Const USBCAN_WARN_SYS_RXOVERRUN As Byte = &H81   'Ein Überlauf im Empfangsbuffer trat auf
  Public Const USBCAN_WARN_DLL_RXOVERRUN As Byte = &H82 'Eine Botschaft konnte nicht abgeholt werden
  Public Const USBCAN_WARN_FW_TXOVERRUN As Byte = &H85  'Ein Überlauf im Sendebuffer trat auf
  Public Const USBCAN_WARN_FW_RXOVERRUN As Byte = &H86  'Ein Überlauf im Empfangsbuffer trat auf
  Public Const USBCAN_WARN_NULL_PTR As Byte = &H90  'Null-Pointer Übergabe, Parameter werden nicht verändert

  Public Const USBCAN_CANERR_OK As Short = &H0     'OK, keine Fehler aufgetreten
  Public Const USBCAN_CANERR_XMTFULL As Short = &H1     'Transmit Buffer Full
  Public Const USBCAN_CANERR_OVERRUN As Short = &H2     'Receive Buffer Overrun
  Public Const USBCAN_CANERR_BUSLIGHT As Short = &H4     'Busfehlerzähler zeigt auf Light-Error
  Public Const USBCAN_CANERR_BUSHEAVY As Short = &H8     'Busfehlerzähler zeigt auf Heavy-Error
  Public Const USBCAN_CANERR_BUSOFF As Short = &H10    'Busoff-Zustand wird eingenommen
  Public Const USBCAN_CANERR_QRCVEMPTY As Short = &H20    'Receive Queue Data is empty on Read
  Public Const USBCAN_CANERR_QOVERRUN As Short = &H40    'Receive Queue Overrun
  Public Const USBCAN_CANERR_QXMTFULL As Short = &H80    'Transmit Queue is full
  Public Const USBCAN_CANERR_REGTEST As Short = &H100   'Register Test Failure after Reset leaving Config
  Public Const USBCAN_CANERR_MEMTEST As Short = &H200   'Memory Test Failure after Reset leaving Config

  'Return-Values USBCAN_GetStatus:
  'Eigenschaften des Rückgabewertes beachten!

  Public Const USBCAN_USBERR_OK As Byte = &H0 'Kein Fehler

  'Acceptance Filter for USBCAN_Init
  Public Const USBCAN_AMR_ALL As Integer = &HFFFFFFFF
  Public Const USBCAN_ACR_ALL As Integer = &H0

  'Output Control Register
  Public Const USBCAN_OCR_DEFAULT As Byte = &H1A

  '*****************************************************************************
  'Konstanten für GetFirmwareVersion - USBCAN_GetFWV_byChanNr(), Reset - USBCAN_Reset(),
  'SendCanMsg_SingleShot(), DeinitCAN_byChanNr()

  Public Const USBCAN_CHANNEL_CH0 As Byte = &H0
  Public Const USBCAN_CHANNEL_CH1 As Byte = &H1
  Public Const USBCAN_CHANNEL_ANY As Byte = &HFF  'Baute nur einen CAN und nimmt immer diesen

  'Konstanten für Reset
  Public Const USBCAN_RESET_ALL As Integer = &H0
  Public Const USBCAN_RESET_NO_STATUS As Integer = &H1
  Public Const USBCAN_RESET_NO_CANCTRL As Integer = &H2
  Public Const USBCAN_RESET_NO_TXCOUNTER As Integer = &H4
  Public Const USBCAN_RESET_NO_RXCOUNTER As Integer = &H8
  Public Const USBCAN_RESET_NO_TXBUFFER_DLL As Integer = &H20
  Public Const USBCAN_RESET_NO_TXBUFFER_FW As Integer = &H80
  Public Const USBCAN_RESET_NO_RXBUFFER_CH As Integer = &H100
  Public Const USBCAN_RESET_NO_RXBUFFER_DLL As Integer = &H200
  Public Const USBCAN_RESET_NO_RXBUFFER_SYS As Integer = &H400
  Public Const USBCAN_RESET_NO_RXBUFFER_FW As Integer = &H800
  Public Const USBCAN_RESET_FIRMWARE As Integer = &HFFFFFFFF

  '*****************************************************************************
  'Konstanten für Produkt-ID

  'A) Byte 0: Produkt-ID:
  Public Const USBCAN_PRODCODE_MASK_PID As Integer = &HFFFF            'Maskiert die Produkt-ID

  'Liste aller derzeit verfügbare Produkt-IDs:
  Public Const USBCAN_PRODCODE_PID_TWO_CHA As Integer = &H1          '2-Kanal-Device (wenn noch kein Devicename zugewiesen wurde!)
  Public Const USBCAN_PRODCODE_PID_GW001 As Integer = &H1100      'GW-001
  Public Const USBCAN_PRODCODE_PID_GW002 As Integer = &H1102      'GW-002
  Public Const USBCAN_PRODCODE_PID_MULTIPORT As Integer = &H1103      'multiport CAN-to-USB G3
  Public Const USBCAN_PRODCODE_PID_BASIC As Integer = &H1104      'USB-CANmodul1 (BASIC) G3
  Public Const USBCAN_PRODCODE_PID_ADVANCED As Integer = &H1105      'USB-CANmodul2 (ADVANCED) G3

  'Konstanten für Parameter EventHandlerCreate
  Public Const USBCAN_DEFAULT_BUFFER_ENTRIES As Short = 4096 ' Default Buffer entries, Pass as BufferEntries if unknown
End Module
