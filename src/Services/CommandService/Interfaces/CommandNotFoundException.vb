Namespace Services.CommandService.Interfaces
    ''' <summary>
    ''' Exception thrown when a command is not found in the command service
    ''' </summary>
    Public Class CommandNotFoundException
        Inherits Exception

        Private _guid As Guid

        ''' <summary>
        ''' The key of the command that was not found
        ''' </summary>
        Public ReadOnly Property Guid As Guid
            Get
                Return _guid
            End Get
        End Property

        ''' <summary>
        ''' Both constructors put the guid in the message and keep it in Guid, so handlers can read
        ''' it without parsing the text.
        ''' </summary>
        Public Sub New(notFoundGuid As Guid, innerException As Exception)
            MyBase.New(String.Format("Command with Guid {0} is not found.", notFoundGuid), innerException)
            _guid = notFoundGuid
        End Sub

        Public Sub New(notFoundGuid As Guid)
            MyBase.New(String.Format("Command with Guid {0} is not found.", notFoundGuid))
            _guid = notFoundGuid
        End Sub
    End Class
End Namespace
