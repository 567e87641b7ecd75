' Replacement for the maker's EvvaLin.Interfaces assembly, which is not served: the interfaces and
' enums the library names, with the members it calls. Interfaces the host hands in stay interfaces.
Namespace EvvaLin.Interfaces
    ''' <summary>
    ''' Kinds of objects the host manages.
    ''' </summary>
    Public Enum ManagedType
        EmailTemplate
        File
        Computer
        Client
        WorkItem
        Ticket
        Script
        EmailEvent
        Project
        ProductAdd
        ProductEdit
        ServiceTicket
        Security
    End Enum

    ''' <summary>
    ''' The host program; it hands itself to the library's integrations.
    ''' </summary>
    Public Interface IControlCenter
    End Interface
End Namespace
