' Describes a category node for the category explorer. It adds an icon provider Guid, an icon
' value and an item-reordering flag to the header, Guid, command and tooltip kept by
' CategoryExplorerObject. All of these are fixed at construction. Clone rebuilds the node through
' the same constructor, so they carry over to the copy.
Imports IxbeDor.Controls.CategoryExplorer.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer.Classes
Public Class Category
    Inherits CategoryExplorerObject
    Implements Interfaces.ICategory

    Private ReadOnly _iconProviderGuid As Guid
    Public ReadOnly Property IconProviderGuid As Guid Implements Interfaces.ICategory.IconProviderGuid
        Get
            Return _iconProviderGuid
        End Get
    End Property

    Private ReadOnly _iconValue As Integer
    Public ReadOnly Property IconValue As Integer Implements Interfaces.ICategory.IconValue
        Get
            Return _iconValue
        End Get
    End Property

    ''' <summary>
    ''' This auto-property is read-only and initialised to True, so every Category reports an icon,
    ''' whatever icon values were passed in.
    ''' </summary>
    Public ReadOnly Property HasIcon As Boolean = True Implements Interfaces.ICategory.HasIcon

    Private ReadOnly _allowItemReordering As Boolean
    Public ReadOnly Property AllowItemReordering As Boolean Implements Interfaces.ICategory.AllowItemReordering
        Get
            Return _allowItemReordering
        End Get
    End Property

    Public Sub New (text As String, guid As Guid, command As IPermissionCommand, iconProviderGuid As Guid,
                   iconValue As Integer, Optional toolTip As String = Nothing, Optional allowItemReordering As Boolean = False)
        MyBase.New (text, guid, command, toolTip)
        _iconProviderGuid = iconProviderGuid
        _iconValue = iconValue
        _allowItemReordering = allowItemReordering
    End Sub

    ''' <summary>
    ''' Copies what the base Clone copies, plus the icon and the reordering flag.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Children, MenuItems, CommandParameter and the HasNewItem, IsEnabled, IsSelected and
        ' IsVisible flags are not carried over. The clone starts with its own empty collections
        ' and all flags False.
        Return New Category(Header, Guid, Command, IconProviderGuid, IconValue, ToolTip, AllowItemReordering) With {
            .AdditionalData = AdditionalData
        }
    End Function
End Class
End Namespace
