' View model for a button that opens a menu of IContextMenuItem children. The header and icon
' values are fixed at construction. The children are copied into a BindableCollection, and
' EmptyVisibilityState defaults to Collapsed. MenuIconButton reads Children to build its menu and,
' before opening, copies this CommandParameter into every item of the tree.
Imports IxbeDor.Classes
Imports IxbeDor.Controls.Buttons.MenuIconButton.Interfaces
Imports IxbeDor.Interfaces
Imports VisibleState = IxbeDor.Controls.Buttons.MenuIconButton.Interfaces.IMenuIconButtonViewModel.VisibleState

Namespace Controls.Buttons.MenuIconButton.Classes
Public Class MenuIconButtonViewModel
    Inherits ViewModelBase
    Implements IMenuIconButtonViewModel

    ''' <summary>
    ''' Passing no children, or Nothing, leaves the collection empty but still present.
    ''' </summary>
    Public Sub New(ByVal header As String, ByVal iconProviderGuid As Guid, ByVal iconValue As Integer, Optional ByVal children As IEnumerable(Of IContextMenuItem) = Nothing, Optional ByVal emptyVisiblityState As VisibleState = VisibleState.Collapsed)
        _header = header
        _iconProviderGuid = iconProviderGuid
        _iconValue = iconValue
        EmptyVisibilityState = emptyVisiblityState

        If children IsNot Nothing Then
            _children.AddRange(children, True)
        End If
    End Sub


    ''' <summary>
    ''' Returns True whatever the icon Guid and value are.
    ''' </summary>
    Public ReadOnly Property HasIcon As Boolean Implements IMenuIconButtonViewModel.HasIcon
        Get
            Return True
        End Get
    End Property

    Private _iconProviderGuid As Guid
    Public ReadOnly Property IconProviderGuid As Guid Implements IMenuIconButtonViewModel.IconProviderGuid

        Get
            Return _iconProviderGuid
        End Get
    End Property

    Private _iconValue As Integer
    Public ReadOnly Property IconValue As Integer Implements IMenuIconButtonViewModel.IconValue

        Get
            Return _iconValue
        End Get
    End Property

    ''' <summary>
    ''' Created with the instance and never replaced, so Children never returns Nothing and bindings
    ''' keep the same collection object.
    ''' </summary>
    Private _children As New BindableCollection(Of IContextMenuItem)
    Public ReadOnly Property Children As IBindableCollection(Of IContextMenuItem) Implements IMenuIconButtonViewModel.Children

        Get
            Return _children
        End Get

    End Property

    ''' <summary>
    ''' Seeded by the constructor's optional argument and writable afterwards.
    ''' </summary>
    Public Property EmptyVisibilityState As VisibleState Implements IMenuIconButtonViewModel.EmptyVisibilityState


    Private _header As String
    Public ReadOnly Property Header As String Implements IMenuIconButtonViewModel.Header
        Get
            Return _header
        End Get
    End Property

    ''' <summary>
    ''' Can be set after construction; a non-Nothing value is pushed into the menu items each time
    ''' the button opens its menu.
    ''' </summary>
    Public Property CommandParameter As Object Implements IMenuIconButtonViewModel.CommandParameter
        Get
            Return Me._CommandParameter
        End Get
        Set(ByVal value As Object)
            Me._CommandParameter = value
        End Set
    End Property
    Private _CommandParameter As Object

End Class
End Namespace
