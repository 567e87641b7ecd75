' View model for a plain icon button. The header, the permission command, the icon provider Guid
' and the icon value are fixed by the constructor and exposed read-only through
' IIconButtonViewModel. CommandParameter is the only value that can change after construction.
Imports IxbeDor.Controls.Buttons.IconButton.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.Buttons.IconButton.Classes
Public Class IconButtonViewModel
    Inherits ViewModelBase
    Implements IIconButtonViewModel

    ''' <summary>
    ''' Stores the arguments as given, without validation, so a Nothing header or command is kept as
    ''' is.
    ''' </summary>
    Sub New(ByVal header As String, ByVal command As IPermissionCommand, ByVal iconProviderGuid As Guid, ByVal iconValue As Integer)
        _header = header
        _command = command
        _iconProviderGuid = iconProviderGuid
        _iconValue = iconValue
    End Sub

    Private _command As IPermissionCommand
    Public ReadOnly Property Command As IPermissionCommand Implements IIconButtonViewModel.Command
        Get
            Return _command
        End Get
    End Property

    ''' <summary>
    ''' Can be set after construction; changing it raises no change notification, so a binding
    ''' already read won't see the new value.
    ''' </summary>
    Public Property CommandParameter As Object Implements IIconButtonViewModel.CommandParameter
        Get
            Return Me._CommandParameter
        End Get
        Set(ByVal value As Object)
            Me._CommandParameter = value
        End Set
    End Property
    Private _CommandParameter As Object

    Private _hasIcon As Boolean

    ''' <summary>
    ''' Returns True whatever the icon Guid and value are.
    ''' </summary>
    Public ReadOnly Property HasIcon As Boolean Implements IIconButtonViewModel.HasIcon
        Get
            Return True
        End Get
    End Property

    Private _iconProviderGuid As Guid
    Public ReadOnly Property IconProviderGuid As Guid Implements IIconButtonViewModel.IconProviderGuid
        Get
            Return _iconProviderGuid
        End Get
    End Property

    Private _iconValue As Integer
    Public ReadOnly Property IconValue As Integer Implements IIconButtonViewModel.IconValue
        Get
            Return _iconValue
        End Get
    End Property

    Private _header As String
    Public ReadOnly Property Header As String Implements IIconButtonViewModel.Header
        Get
            Return _header
        End Get
    End Property
End Class
End Namespace
