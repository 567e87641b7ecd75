' Context menu item that is a selectable named entry, parent and child of other menu items,
' carries a command, exposes a type and is disposable.
Namespace Interfaces
    Public Interface IContextMenuItem
        Inherits IListItem, IParent(Of IContextMenuItem), ICommandHolder, IChild(Of IContextMenuItem), ITypeProvider, IDisposable

        Enum SubItemSelectionMode
            None
            [Single]
            Multiple
        End Enum

        ReadOnly Property SelectionMode As SubItemSelectionMode

    End Interface
End Namespace
