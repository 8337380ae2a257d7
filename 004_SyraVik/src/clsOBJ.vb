''' <summary>
''' Holds one object's description and current state: its CAN, node and object numbers, a 16-bit
''' value split into high and low bytes, a resizable array of crossing values, and flag bits. Most
''' data lives in the private OBJ_FULL structure behind pass-through properties; STATUS and the two
''' model structures sit in separate fields. WORK packs five WorkByte flags into one byte.
''' StatusModel_INIT and ValueModel_INIT unpack a configuration byte into bit flags and a 4-bit
''' code. Initialize can be called again to reset identity, value, crossings and display flags.
''' </summary>
Public Class clsOBJ
    ''' <summary>
    ''' A Structure held in a field, so the property setters below change it in place rather than a
    ''' copy.
    ''' </summary>
    Private OBJ As OBJ_FULL
    Private Structure OBJ_FULL
        Public Key As String
        Public Name As String
        Public CAN As Byte
        Public NND As Byte
        Public Number As Byte
        Public WorkByte As OBJ_WORK
        Public Value As Integer 'Status, Value        
        Public CrossCount As Byte
        ''' <summary>
        ''' Sized to two entries by Initialize and to exactly CrossCount entries by the CrossCount
        ''' setter.
        ''' </summary>
        Public Cross() As Integer 'Impulsabstand
        Public Help As String 'Hilfetext zu OBJ
        Public Handle As Integer
        Public isStatus As Boolean 'Schrift dünn=0, Schrift fett=1
        Public isCross As Boolean 'irgendwelche Kreuzungen gewählt?
        Public isValue As Boolean 'Wert zugewiesen; Text nicht anzeigen -> Value
        Public FormatArray As FORMAT_IA
        Public Array As Object()
    End Structure
#Region "INIT"
    Public Sub New(Optional _can As Byte = 1, Optional _nnd As Byte = 0, Optional _obj As Byte = 0)
        Initialize(_can, _nnd, _obj)
    End Sub
    ''' <summary>
    ''' Name, Key, Help, Handle, WorkByte, CrossCount, Array, STATUS and both models are left
    ''' untouched, so a reused instance keeps them; CrossCount even stays as it was while Cross is
    ''' resized to two entries.
    ''' </summary>
    Public Sub Initialize(Optional _can As Byte = 1, Optional _nnd As Byte = 0, Optional _obj As Byte = 0)
        OBJ.CAN = _can
        OBJ.NND = _nnd
        OBJ.Number = _obj
        OBJ.Value = 0
        ReDim OBJ.Cross(1)
        OBJ.isStatus = False
        OBJ.isCross = False
        OBJ.isValue = False
        OBJ.FormatArray = FORMAT_IA.FORMAT_IA_NOTHING
    End Sub
#End Region

    Public Property bit_present As Boolean
        Get
            ' Same flag that WORK reports as bit value 4.
            Return OBJ.WorkByte.present
        End Get
        Set(value As Boolean)
            OBJ.WorkByte.present = value
        End Set
    End Property
#Region "PROPERTIES"

    '#Name
    Public Property Name As String
        Get
            Return OBJ.Name
        End Get
        Set(value As String)
            OBJ.Name = value
        End Set
    End Property
    '#NND
    Public Property NND As Byte
        Get
            Return OBJ.NND
        End Get
        Set(value As Byte)
            OBJ.NND = value
        End Set
    End Property

    '#CAN
    Public Property CAN As Byte
        Get
            Return OBJ.CAN
        End Get
        Set(value As Byte)
            OBJ.CAN = value
        End Set
    End Property
    '#Number
    Public Property Number As Byte
        Get
            Return OBJ.Number
        End Get
        Set(value As Byte)
            OBJ.Number = value
        End Set
    End Property

    ''' <summary>
    ''' Stored outside OBJ, so Initialize does not reset it.
    ''' </summary>
    Private mySTATUS As Byte
    ''' <summary>Byte für Schreibrechte für neue Werte</summary> 
    Public Property STATUS As Byte
        Get
            Return mySTATUS
        End Get
        Set(value As Byte)
            mySTATUS = value
        End Set
    End Property
    Public Property WORK As Byte
        Get
            ' Builds the byte from flags with weights change 1, refresh 2, present 4, value 8 and
            ' save 128; present plus save gives 132.
            WORK = Nothing
            If OBJ.WorkByte.change = True Then WORK += 1
            If OBJ.WorkByte.refresh = True Then WORK += 2
            If OBJ.WorkByte.present = True Then WORK += 4
            If OBJ.WorkByte.value = True Then WORK += 8
            If OBJ.WorkByte.save = True Then WORK += 128
        End Get
        Set(value As Byte)

            ' Any nonzero masked result converts to True; bits 16, 32 and 64 have no flag and are
            ' dropped, so writing 255 and reading back gives 143.
            OBJ.WorkByte.change = value And 1
            OBJ.WorkByte.refresh = (value And 2)
            OBJ.WorkByte.present = (value And 4)
            OBJ.WorkByte.value = (value And 8)
            OBJ.WorkByte.save = (value And 128)
        End Set
    End Property

    '#Status/Value
    Public Property Value As Integer
        Get
            Return OBJ.Value
        End Get
        Set(value As Integer)
            OBJ.Value = value
        End Set
    End Property
    '#HVal
    Public Property HVal As Byte
        Get
            ' The mask leaves a multiple of 256, so the division is exact: a Value of &H1234 gives
            ' &H12.
            Return (OBJ.Value And &HFF00) / 256
        End Get
        Set(value As Byte)
            Dim v As Integer = value
            ' Only the old low byte is kept, so bits above 16 are cleared: Value &H1234 with HVal
            ' &HAB becomes &HAB34.
            OBJ.Value = (v * 256) + (OBJ.Value And &HFF)
        End Set
    End Property
    '#LVal
    Public Property LVal As Byte
        Get
            Return (OBJ.Value And &HFF)
        End Get
        Set(value As Byte)
            ' Keeps bits 8 to 15 and clears any bits above them: Value &H12345 with LVal 1 becomes
            ' &H2301.
            OBJ.Value = (OBJ.Value And &HFF00) + value
        End Set
    End Property

    ''' <summary>Anzahl Kreuzungen</summary> 
    Public Property CrossCount As Byte
        Get
            Return OBJ.CrossCount
        End Get
        Set(value As Byte)
            OBJ.CrossCount = value
            ' ReDim without Preserve discards every existing crossing value; a count of 0 leaves
            ' an empty array.
            ReDim OBJ.Cross(value - 1)
        End Set
    End Property

    ''' <param name="_num">Nummer der Kreuzung (0..n)</param>
    ''' <summary>Kreuzungswert</summary> 
    Default Public Property Cross(_num As Integer) As Integer
        Get
            ' _num must lie within the current array bounds (0 or 1 after Initialize alone),
            ' otherwise the access throws.
            Return OBJ.Cross(_num)
        End Get
        Set(value As Integer)
            OBJ.Cross(_num) = value
        End Set
    End Property


    '#Help
    Public Property Help As String
        Get
            Return OBJ.Help
        End Get
        Set(value As String)
            OBJ.Help = value
        End Set
    End Property

    '#Handle
    Public Property Handle As Integer
        Get
            Return OBJ.Handle
        End Get
        Set(value As Integer)
            OBJ.Handle = value
        End Set
    End Property

    Public Property isStatus As Boolean
        Get
            Return OBJ.isStatus
        End Get
        Set(value As Boolean)
            OBJ.isStatus = value
        End Set
    End Property
    Public Property isCross As Boolean
        Get
            Return OBJ.isCross
        End Get
        Set(value As Boolean)
            OBJ.isCross = value
        End Set
    End Property
    Public Property isValue As Boolean
        Get
            Return OBJ.isValue
        End Get
        Set(value As Boolean)
            OBJ.isValue = value
        End Set
    End Property

    Public Structure STRUC_OBJ_StatusModel
        Friend _Byte As Byte
        Friend _LockHighValue As Boolean
        Friend _LockLowValue As Boolean
        Friend _HandlStatus As Boolean
        Friend _HandlValue As Boolean
        Friend _Func As OBJ_SM_Func
    End Structure
    Public Structure STRUC_OBJ_ValueModel
        Friend _Byte As Byte
        Friend _Vertical As Boolean
        Friend _Decimal As Boolean
        Friend _Sign As Boolean
        Friend _Unit As Boolean
        Friend _Control As OBJ_VM_Control
    End Structure

    Private strucStatusModel As New STRUC_OBJ_StatusModel
    Public Property StatusModel As STRUC_OBJ_StatusModel
        Get
            ' Returns a copy of the structure, so changing a field of the result has no effect on
            ' this object; assign the whole structure or call StatusModel_INIT.
            Return strucStatusModel
        End Get
        Set(value As STRUC_OBJ_StatusModel)
            strucStatusModel = value
        End Set
    End Property

    Private strucValueModel As New STRUC_OBJ_ValueModel
    Public Property ValueModel As STRUC_OBJ_ValueModel
        Get
            Return strucValueModel
        End Get
        Set(value As STRUC_OBJ_ValueModel)
            strucValueModel = value
        End Set
    End Property

    Public Sub StatusModel_INIT(_sm As Byte)

        ' Example: &HA3 gives LockHighValue True, LockLowValue False, HandlValue True (bit &H20),
        ' HandlStatus False (bit &H10) and Func 3.
        strucStatusModel._Byte = _sm
        strucStatusModel._LockHighValue = ((_sm And &H80) <> &H0) ' Zustand des positiven Bereichs bei Schalter "RELATIV DEPENDED" <S> oder "POTI DEPENDED" <O>  0=ignore value 128-255; 1=use value 128-255
        strucStatusModel._LockLowValue = ((_sm And &H40) <> &H0)
        strucStatusModel._HandlStatus = ((_sm And &H10) <> &H0)
        strucStatusModel._HandlValue = ((_sm And &H20) <> &H0)
        strucStatusModel._Func = _sm And &HF
    End Sub
    Public Sub ValueModel_INIT(_vm As Byte)
        ' Example: &H52 gives Decimal and Unit True, Vertical and Sign False, and Control 2, while
        ' the raw byte stays in _Byte.
        strucValueModel._Byte = _vm
        strucValueModel._Vertical = ((_vm And &H80) <> &H0)
        strucValueModel._Decimal = ((_vm And &H40) <> &H0)
        strucValueModel._Sign = ((_vm And &H20) <> &H0)
        strucValueModel._Unit = ((_vm And &H10) <> &H0)
        strucValueModel._Control = _vm And &HF
    End Sub
    Public Property Key As String
        Get
            Return OBJ.Key
        End Get
        Set(value As String)
            OBJ.Key = value
        End Set
    End Property

    Public Property FormatArray As FORMAT_IA
        Get
            Return OBJ.FormatArray
        End Get
        Set(value As FORMAT_IA)
            OBJ.FormatArray = value
        End Set
    End Property
    Public Property Array As Object
        Get
            Return OBJ.Array
        End Get
        Set(value As Object)
            ' The field is an Object(), so the assigned value must convert to an object array.
            OBJ.Array = value
        End Set
    End Property


#End Region




End Class
