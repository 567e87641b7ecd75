' Contracts for entries in the category explorer. A shared base is clonable, selectable, carries a
' command and can parent further explorer objects. Two specializations build on it: items that can
' be marked favorite, and categories that carry an icon.
Imports IxbeDor.Interfaces
Imports System.ComponentModel

Namespace Controls.CategoryExplorer.Interfaces
    Public Interface ICategoryExplorerObject
        Inherits ICloneable, IListItem, ICommandHolder, IParent(Of ICategoryExplorerObject)

        ReadOnly Property Guid As Guid
        ReadOnly Property ToolTip As String

        ReadOnly Property MenuItems As IBindableCollection(Of ICategoryExplorerMenuItem)

        Property IsVisible As Boolean
        Property IsEnabled As Boolean
        Property HasNewItem As Boolean
        Property AdditionalData As Object

    End Interface

    Public Interface ICategoryItem
        Inherits ICategoryExplorerObject

        Property IsFavorite As Boolean

    End Interface

    Public Interface ICategory
        Inherits ICategoryExplorerObject, IIconItem

        ReadOnly Property AllowItemReordering As Boolean

    End Interface
End Namespace
