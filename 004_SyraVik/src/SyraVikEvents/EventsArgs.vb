Namespace SyraVikEvents
Public Class EventsArgs
    Private myCAN As Byte
    Private myNND As Byte
    Private myCRIS As Byte
    ''' <summary>
    ''' Stored as an Integer, but the constructor and the COMMAND setter only accept a Byte, so it
    ''' only ever holds 0 to 255.
    ''' </summary>
    Private myCOMMAND As Integer

    ''' <summary>
    ''' Only the command is set here; CAN, NND and CRIS start at 0 until they are assigned.
    ''' </summary>
    Public Sub New(Optional ByVal COMM As Byte = 0)
        myCOMMAND = COMM
    End Sub

    Property CAN() As Byte
        Get
            Return myCAN
        End Get
        Set(ByVal value As Byte)
            myCAN = value
        End Set
    End Property


    Property NND() As Byte
        Get
            Return myNND
        End Get
        Set(ByVal value As Byte)
            myNND = value
        End Set
    End Property

    Property CRIS() As Byte
        Get
            Return myCRIS
        End Get
        Set(ByVal value As Byte)
            myCRIS = value
        End Set
    End Property

    Property COMMAND() As Byte
        Get
            ' The Integer is narrowed back to Byte, which cannot overflow because every stored
            ' value came in as a Byte.
            Return myCOMMAND
        End Get
        Set(ByVal value As Byte)
            myCOMMAND = value
        End Set
    End Property
End Class
End Namespace
