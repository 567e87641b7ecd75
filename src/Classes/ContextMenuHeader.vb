' Marks a context-menu entry as a text-only header; ContextMenuHelper.Sanitize keeps headers even
' when no command can run.
Imports IxbeDor.Interfaces

Namespace Classes
Public Class ContextMenuHeader
    Inherits ContextMenuItem
    Implements IContextMenuHeader

    Public Sub New(header As String)
        MyBase.New(header)
    End Sub

    Public Overrides ReadOnly Property Type As Type
        Get
            Return GetType(IContextMenuHeader)
        End Get
    End Property
End Class
End Namespace
