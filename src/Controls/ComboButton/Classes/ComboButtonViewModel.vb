' Supplies the view models for a combo button that works either as a plain command button or as a
' dropdown of context-menu items. The command constructor leaves Mode at Command and stores the
' command, while the items constructor switches Mode to Menu and copies the items into Children.
' An icon is recorded only when both the provider guid and the value are given. The grid subclass
' replaces the command with one whose action does nothing and whose can-execute check depends on
' how many objects the parameter holds, and it asks for a disabled rather than hidden button when
' there are no children.
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.ComboButton.Interfaces

Namespace Controls.ComboButton.Classes
Public Class ComboButtonViewModel
    Inherits ViewModelBase
    Implements IComboButtonViewModel

    ''' <summary>
    ''' In command mode Children stays Nothing, and the command is stored as given, without a null
    ''' check.
    ''' </summary>
    Public Sub New(ByVal command As IPermissionCommand, Optional ByVal header As String = Nothing, Optional ByVal iconProviderGuid As Guid? = Nothing, Optional ByVal iconValue As Integer? = Nothing)
        _header = header
        _command = command

        ' If only one of the two icon values is supplied, both are ignored and HasIcon stays
        ' False.
        If iconProviderGuid.HasValue AndAlso iconValue.HasValue Then
            _iconProviderGuid = iconProviderGuid.Value
            _iconValue = iconValue.Value
            _hasIcon = True
        End If
    End Sub

    Public Sub New(ByVal items As IEnumerable(Of IContextMenuItem), Optional ByVal header As String = Nothing, Optional ByVal iconProviderGuid As Guid? = Nothing, Optional ByVal iconValue As Integer? = Nothing)
        If items Is Nothing Then Throw New ArgumentNullException("items")
        _mode = IComboButtonViewModel.ComboButtonMode.Menu

        _children = New BindableCollection(Of IContextMenuItem)()
        Children.SuppressCollectionChanged = True
        Children.ReplaceWith(items, False)
        Children.SuppressCollectionChanged = False

        _header = header

        If iconProviderGuid.HasValue AndAlso iconValue.HasValue Then
            _iconProviderGuid = iconProviderGuid.Value
            _iconValue = iconValue.Value
            _hasIcon = True
        End If
    End Sub

    Private _children As IBindableCollection(Of IContextMenuItem)
    Public ReadOnly Property Children As IBindableCollection(Of IContextMenuItem) Implements IComboButtonViewModel.Children
        Get
            Return _children
        End Get
    End Property

    Private _command As IPermissionCommand
    Public Overridable ReadOnly Property Command As IPermissionCommand Implements IComboButtonViewModel.Command
        Get
            Return _command
        End Get
    End Property

    Public Property CommandParameter As Object Implements IComboButtonViewModel.CommandParameter

    Private _header As String
    Public Overridable ReadOnly Property Header As String Implements IComboButtonViewModel.Header
        Get
            Return _header
        End Get
    End Property

    Private _iconProviderGuid As Guid
    Public ReadOnly Property IconProviderGuid As Guid Implements IComboButtonViewModel.IconProviderGuid
        Get
            Return _iconProviderGuid
        End Get
    End Property

    Private _iconValue As Integer
    Public ReadOnly Property IconValue As Integer Implements IComboButtonViewModel.IconValue
        Get
            Return _iconValue
        End Get
    End Property

    Private _hasIcon As Boolean
    Public ReadOnly Property HasIcon As Boolean Implements IComboButtonViewModel.HasIcon
        Get
            Return _hasIcon
        End Get
    End Property

    ''' <summary>
    ''' Tells the view what to do with a menu-mode button that has no children; the base answer is
    ''' to hide it.
    ''' </summary>
    Public Overridable ReadOnly Property VisibleStateWithNoChildren As IComboButtonViewModel.VisibleState Implements IComboButtonViewModel.VisibleStateWithNoChildren
        Get
            Return IComboButtonViewModel.VisibleState.Hidden
        End Get
    End Property

    ''' <summary>
    ''' Command is the default mode; only the items constructor changes it to Menu.
    ''' </summary>
    Private _mode As IComboButtonViewModel.ComboButtonMode = IComboButtonViewModel.ComboButtonMode.Command
    Public ReadOnly Property Mode As IComboButtonViewModel.ComboButtonMode Implements IComboButtonViewModel.Mode
        Get
            Return _mode
        End Get
    End Property

End Class

Public Class GridControlComboButtonViewModel
    Inherits ComboButtonViewModel

    Sub New(ByVal items As IEnumerable(Of IContextMenuItem), Optional ByVal header As String = Nothing, Optional ByVal iconProviderGuid As Guid? = Nothing, Optional ByVal iconValue As Integer? = Nothing, Optional ByVal allowMultiSelect As Boolean = True)
        MyBase.New(items, header, iconProviderGuid, iconValue)
        _allowMultiSelect = allowMultiSelect
    End Sub

    Private _allowMultiSelect As Boolean

    ''' <summary>
    ''' This field is separate from the base class's _command; the overridden Command property
    ''' returns this relay command instead.
    ''' </summary>
    Private _command As IPermissionCommand = New RelayCommand(AddressOf CommandAction, AddressOf CommandCanExecute)
    Public Overrides ReadOnly Property Command As IPermissionCommand
        Get
            Return _command
        End Get
    End Property

    Private Sub CommandAction(ByVal param As Object)
        'Intentionally Nothing
    End Sub

    ''' <summary>
    ''' The parameter must be a non-null IEnumerable(Of Object); with multi-select a selection of 3
    ''' passes and 0 fails, without it only exactly 1 passes.
    ''' </summary>
    Protected Overridable Function CommandCanExecute(ByVal param As Object) As Boolean
        If param Is Nothing OrElse Not TypeOf param Is IEnumerable(Of Object) Then Return False
        Dim count As Integer = DirectCast(param, IEnumerable(Of Object)).Count
        If _allowMultiSelect Then
            Return count > 0
        Else
            Return count = 1
        End If
    End Function

    ''' <summary>
    ''' Keeps a grid button with no children shown but disabled instead of hidden.
    ''' </summary>
    Public Overrides ReadOnly Property VisibleStateWithNoChildren As IComboButtonViewModel.VisibleState
        Get
            Return IComboButtonViewModel.VisibleState.Disabled
        End Get
    End Property

End Class

End Namespace
