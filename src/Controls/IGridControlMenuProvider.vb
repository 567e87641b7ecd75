' Obsolete contract for supplying grid context menu items, with a Preamble step.
Imports IxbeDor.Interfaces

Namespace Controls
    <Obsolete>
    Public Interface IGridControlMenuProvider
        Sub Preamble()
        Function GetContextMenuItems() As IEnumerable(Of IContextMenuItem)
    End Interface
End Namespace
