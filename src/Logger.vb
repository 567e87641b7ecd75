' Holds one process-wide IPresentationLogger, which callers set and read through the shared
' Instance property; the private constructor prevents instances.
Imports IxbeDor.Interfaces

Public NotInheritable Class Logger
    ''' <summary>
    ''' Initialized instance of logger
    ''' </summary>
    Private Shared _Instance As IPresentationLogger

    Private Sub New()

    End Sub

    Public Shared Property Instance() As IPresentationLogger
        Get
            Return _Instance
        End Get
        Set(value As IPresentationLogger)
            _Instance = value
        End Set
    End Property
End Class
