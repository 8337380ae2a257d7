''' <summary>
''' The program's name, version and notes as frmAbout and the restart prompt show them.
''' </summary>
Public Class AssemblyInfo

    Public ReadOnly Property Title() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    Public ReadOnly Property Copyright() As String
        Get
            Return My.Application.Info.Copyright
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return My.Application.Info.Description
        End Get
    End Property

End Class
