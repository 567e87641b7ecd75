Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer.Interfaces
    ''' <summary>
    ''' A context menu entry of a category explorer item.
    ''' </summary>
    Public Interface ICategoryExplorerMenuItem
        Inherits IContextMenuItem

    End Interface
End Namespace
