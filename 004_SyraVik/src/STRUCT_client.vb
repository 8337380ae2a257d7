''' <summary>
''' A device heard on the UDP discovery port (frmNND.QRScanRegistration: "HI:...:UUID:...:MODEL:...:VENDOR").
''' </summary>
Public Structure STRUCT_client
    Dim UUID As String
    Dim VENDOR As String
    Dim MODEL As String
    Dim LastMesDate As DateTime
End Structure
