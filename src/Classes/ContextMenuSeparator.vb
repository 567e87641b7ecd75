' A headerless menu separator; Sanitize keeps separators but removes adjacent duplicates and any
' left at a list's start or end.
Imports IxbeDor.Interfaces

Namespace Classes
Public Class ContextMenuSeparator
    Inherits ContextMenuItem
    Implements IContextMenuSeparator

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Overrides ReadOnly Property Type As Type
        Get
            Return GetType(IContextMenuSeparator)
        End Get
    End Property
End Class
End Namespace
