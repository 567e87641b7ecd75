' Root naming contract: anything that has a header string.
Imports System.ComponentModel

Namespace Interfaces
    Public Interface INamedItem
        ReadOnly Property Header As String
    End Interface
End Namespace
