Namespace Interfaces
    ''' <summary>
    ''' A tree item with typed children, and a flag that hides it when a search filters the tree.
    ''' </summary>
    Public Interface ITreeItem(Of T)
        Inherits ITreeItem, IParent(Of T)

        Property IsVisible As Boolean
    End Interface
End Namespace
