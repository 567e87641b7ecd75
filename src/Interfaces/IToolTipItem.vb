' Declares a read-only ToolTip string for an item.
Namespace Interfaces
    Public Interface IToolTipItem
        ReadOnly Property ToolTip As String
    End Interface
End Namespace
