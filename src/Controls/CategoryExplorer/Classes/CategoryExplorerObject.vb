' Base view model for every node in the category explorer. It holds identity data fixed at
' construction (header, Guid, command and tooltip) next to changeable UI state. The four flags and
' CommandParameter are set through ViewModelBase.SetProperty with their property names, while
' AdditionalData is a plain field. Each instance gets its own Children and MenuItems collections,
' exposed through read-only properties so the collection references can't be replaced. The
' constructor is Protected, so instances come only from subclasses or from Clone.
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer.Classes
Public Class CategoryExplorerObject
    Inherits ViewModelBase
    Implements Interfaces.ICategoryExplorerObject

    ''' <summary>
    ''' The field initializer runs once per instance, so a node never shares its children with
    ''' another node, including a clone of itself.
    ''' </summary>
    Private ReadOnly _children As BindableCollection(Of Interfaces.ICategoryExplorerObject) = New BindableCollection(Of Interfaces.ICategoryExplorerObject)
    Public ReadOnly Property Children As IBindableCollection(Of Interfaces.ICategoryExplorerObject) Implements Interfaces.ICategoryExplorerObject.Children
        Get
            Return _children
        End Get
    End Property

    Private ReadOnly _command As IPermissionCommand
    Public ReadOnly Property Command As IPermissionCommand Implements Interfaces.ICategoryExplorerObject.Command
        Get
            Return _command
        End Get
    End Property

    Private ReadOnly _guid As Guid
    Public ReadOnly Property Guid As Guid Implements Interfaces.ICategoryExplorerObject.Guid
        Get
            Return _guid
        End Get
    End Property

    Private ReadOnly _header As String
    Public ReadOnly Property Header As String Implements Interfaces.ICategoryExplorerObject.Header
        Get
            Return _header
        End Get
    End Property

    Private ReadOnly _toolTip As String
    Public ReadOnly Property ToolTip As String Implements Interfaces.ICategoryExplorerObject.ToolTip
        Get
            Return _toolTip
        End Get
    End Property

    Private _hasNewItem As Boolean
    Public Property HasNewItem As Boolean Implements Interfaces.ICategoryExplorerObject.HasNewItem
        Get
            Return _hasNewItem
        End Get
        Set(value As Boolean)
            ' SetProperty takes the field by reference plus the property name as a string literal.
            ' That literal has to be kept in step with the property name if the property is
            ' renamed; the other setters follow the same pattern.
            SetProperty(_hasNewItem, value, "HasNewItem")
        End Set
    End Property

    ''' <summary>
    ''' Like every flag here, this starts False. A newly built node is not enabled, selected or
    ''' visible until someone sets these properties.
    ''' </summary>
    Private _isEnabled As Boolean
    Public Property IsEnabled As Boolean Implements Interfaces.ICategoryExplorerObject.IsEnabled
        Get
            Return _isEnabled
        End Get
        Set(value As Boolean)
            SetProperty(_isEnabled, value, "IsEnabled")
        End Set
    End Property

    Private _isSelected As Boolean
    Public Property IsSelected As Boolean Implements Interfaces.ICategoryExplorerObject.IsSelected
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            SetProperty(_isSelected, value, "IsSelected")
        End Set
    End Property

    Private _isVisible As Boolean
    Public Property IsVisible As Boolean Implements Interfaces.ICategoryExplorerObject.IsVisible
        Get
            Return _isVisible
        End Get
        Set(value As Boolean)
            SetProperty(_isVisible, value, "IsVisible")
        End Set
    End Property

    Private _commandParameter As Object
    Public Property CommandParameter As Object Implements Interfaces.ICategoryExplorerObject.CommandParameter
        Get
            Return _commandParameter
        End Get
        Set(value As Object)
            SetProperty(_commandParameter, value, "CommandParameter")
        End Set
    End Property

    Private _AdditionalData As Object
    Public Property AdditionalData As Object Implements Interfaces.ICategoryExplorerObject.AdditionalData
        Get
            Return _AdditionalData
        End Get
        Set(value As Object)
            ' Unlike the properties above, this is assigned directly without going through
            ' SetProperty.
            _AdditionalData = value
        End Set
    End Property

    Private ReadOnly _menuItems As BindableCollection(Of Interfaces.ICategoryExplorerMenuItem) =
        New BindableCollection(Of Interfaces.ICategoryExplorerMenuItem)
    Public ReadOnly Property MenuItems As IBindableCollection(Of Interfaces.ICategoryExplorerMenuItem) Implements Interfaces.ICategoryExplorerObject.MenuItems
        Get
            Return _menuItems
        End Get
    End Property

    ''' <summary>
    ''' Only subclasses and this class's own Clone can call this. toolTip is Nothing when omitted.
    ''' </summary>
    Protected Sub New(header As String, guid As Guid, command As IPermissionCommand, Optional toolTip As String = Nothing)
        _header = header
        _guid = guid
        _command = command
        _toolTip = toolTip
    End Sub

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        ' Copies only the header, Guid, command, tooltip and the AdditionalData reference. The
        ' copy gets fresh, empty Children and MenuItems, all flags False, and no CommandParameter.
        Return New CategoryExplorerObject(Header, Guid, Command, ToolTip) With {
            .AdditionalData = AdditionalData
        }
    End Function
End Class
End Namespace
