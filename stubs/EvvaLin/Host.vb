' Replacement for the host-side interfaces of the maker's EvvaLin.Interfaces assembly, which is not
' served: the host program, its service locator and its logger. The host hands them in, so they
' stay interfaces, with the members the library calls.
Namespace EvvaLin.Interfaces
    ''' <summary>
    ''' The host program in the version that plugins and data tiles are initialized with.
    ''' </summary>
    Public Interface IControlCenter6
        Inherits IControlCenter
    End Interface

    ''' <summary>
    ''' Gives integrations access to the host's services.
    ''' </summary>
    Public Interface IServiceLocator
    End Interface

    ''' <summary>
    ''' The host's log.
    ''' </summary>
    Public Interface ILogger
        Sub [Error](message As String)
        Sub Debug(message As String)
    End Interface
End Namespace
