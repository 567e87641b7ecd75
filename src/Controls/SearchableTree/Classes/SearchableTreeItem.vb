' Tree node view model holding a header, an integer key, flags, commands and a child collection
' for nesting. Constructor values (key, enabled, editable, selectable and both commands) cannot
' change afterwards, and the header changes only through UpdateHeader. Expansion, visibility,
' selection, edit mode, ShowKey and State are written through the base SetProperty. Parent,
' ParentKey, CommandParameter, AllowFocus and Tag are plain stored values with no such call. Icon
' members report no icon unless overridden.
Imports IxbeDor.Classes
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Interfaces
Namespace Controls.SearchableTree.Classes
Public Class SearchableTreeItem : Inherits ViewModelBase : Implements ISearchableTreeItem

    ''' <summary>
    ''' Only header and key are required; the optional arguments give an enabled, non-editable,
    ''' selectable item with no commands and showKey False.
    ''' </summary>
    Public Sub New(header As String, key As Integer, Optional isEnabled As Boolean = True,
                   Optional isEditable As Boolean = False,
                   Optional command As IPermissionCommand = Nothing,
                   Optional doubleClickCommand As IPermissionCommand = Nothing,
                   Optional showKey As Boolean = False, Optional isSelectable As Boolean = True)

        _header = header
        _key = key
        _isEnabled = isEnabled
        _isEditable = isEditable
        _command = command
        _doubleClickCommand = doubleClickCommand
        _showKey = showKey
        _isSelectable = isSelectable

    End Sub

    ''' <summary>
    ''' The collection instance is fixed for the item's lifetime; adding a child here does not set
    ''' that child's Parent or ParentKey.
    ''' </summary>
    Private ReadOnly _children As New BindableCollection(Of ISearchableTreeItem)
    Public ReadOnly Property Children As IBindableCollection(Of ISearchableTreeItem) Implements ISearchableTreeItem.Children
        Get
            Return _children
        End Get
    End Property

    Private _header As String
    Public Overridable ReadOnly Property Header As String Implements ISearchableTreeItem.Header
        Get
            Return _header
        End Get
    End Property

    Private _inEditMode As Boolean
    Public Property InEditMode As Boolean Implements ISearchableTreeItem.InEditMode
        Get
            Return _inEditMode
        End Get
        Set
            SetProperty(_inEditMode, Value, NameOf(InEditMode))
        End Set
    End Property

    Private _isEditable As Boolean
    Public ReadOnly Property IsEditable As Boolean Implements ISearchableTreeItem.IsEditable
        Get
            Return _isEditable
        End Get
    End Property

    Private _isEnabled As Boolean
    Public ReadOnly Property IsEnabled As Boolean Implements ISearchableTreeItem.IsEnabled
        Get
            Return _isEnabled
        End Get
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded As Boolean Implements ISearchableTreeItem.IsExpanded
        Get
            Return _isExpanded
        End Get
        Set
            SetProperty(_isExpanded, Value, NameOf(IsExpanded))
        End Set
    End Property

    ''' <summary>
    ''' Items start visible, while the other flags start False unless the constructor says
    ''' otherwise.
    ''' </summary>
    Private _isVisible As Boolean = True
    Public Property IsVisible As Boolean Implements ISearchableTreeItem.IsVisible
        Get
            Return _isVisible
        End Get
        Set
            SetProperty(_isVisible, Value, NameOf(IsVisible))
        End Set
    End Property

    Private _isSelected As Boolean
    Public Property IsSelected As Boolean Implements ISearchableTreeItem.IsSelected
        Get
            Return _isSelected
        End Get
        Set
            SetProperty(_isSelected, Value, NameOf(IsSelected))
        End Set
    End Property

    Private _key As Integer
    Public ReadOnly Property Key As Integer Implements ISearchableTreeItem.Key
        Get
            Return _key
        End Get
    End Property

    Public Property Parent As ISearchableTreeItem Implements ISearchableTreeItem.Parent
    Public Property ParentKey As Integer Implements ISearchableTreeItem.ParentKey

    Public Property CommandParameter As Object Implements ISearchableTreeItem.CommandParameter

    Private ReadOnly _command As IPermissionCommand
    Public ReadOnly Property Command As IPermissionCommand Implements ISearchableTreeItem.Command
        Get
            Return _command
        End Get
    End Property

    Private ReadOnly _doubleClickCommand As IPermissionCommand
    Public ReadOnly Property DoubleClickCommand As IPermissionCommand Implements ISearchableTreeItem.DoubleClickCommand
        Get
            Return _doubleClickCommand
        End Get
    End Property

    ''' <summary>
    ''' Header has no setter, so this is the only way to change it after construction, and it raises
    ''' the Header notification itself.
    ''' </summary>
    Public Sub UpdateHeader(value As String) Implements ISearchableTreeItem.UpdateHeader
        Me._header = value
        NotifyPropertyChanged(NameOf(Header))
    End Sub

    Private _showKey As Boolean
    Public Overridable Property ShowKey As Boolean Implements ISearchableTreeItem.ShowKey
        Get
            Return _showKey
        End Get
        Set
            SetProperty(_showKey, Value, NameOf(ShowKey))
        End Set
    End Property

    Public Property AllowFocus As Boolean Implements ISearchableTreeItem.AllowFocus

    ''' <summary>
    ''' The initializer is always overwritten by the constructor, whose isSelectable parameter also
    ''' defaults to True.
    ''' </summary>
    Private ReadOnly _isSelectable As Boolean = True
    Public ReadOnly Property IsSelectable As Boolean Implements ISearchableTreeItem.IsSelectable
        Get
            Return _isSelectable
        End Get
    End Property

    Private _state As Boolean
    Public Property State As Boolean Implements ISearchableTreeItem.State
        Get
            Return _state
        End Get
        Set
            SetProperty(_state, Value, NameOf(State))
        End Set
    End Property

    ''' <summary>
    ''' Equality needs Key and Header to match together and accepts any ISearchableTreeItem
    ''' implementation: (5, "A") equals another (5, "A") but not (5, "B") or (6, "A"). Nothing or a
    ''' non-item returns False, and Parent, Children and the flags play no part.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj IsNot ISearchableTreeItem Then
            Return False
        ElseIf DirectCast(obj, ISearchableTreeItem).Key <> Key Then
            Return False
        ElseIf DirectCast(obj, ISearchableTreeItem).Header <> Header Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stores any caller value; the setter makes no SetProperty or NotifyPropertyChanged call.
    ''' </summary>
    Private _Tag As Object
    Public Overridable Property Tag As Object Implements ISearchableTreeItem.Tag
        Get
            Return _Tag
        End Get
        Set(value As Object)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Base items have no icon; subclasses can override HasIcon, IconProviderGuid and IconValue to
    ''' supply one.
    ''' </summary>
    Public Overridable ReadOnly Property HasIcon As Boolean Implements ISearchableTreeItem.HasIcon
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IconProviderGuid As Guid Implements ISearchableTreeItem.IconProviderGuid
        Get
            Return Guid.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property IconValue As Integer Implements ISearchableTreeItem.IconValue
        Get
            Return 0
        End Get
    End Property

End Class
End Namespace
