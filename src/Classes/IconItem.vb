' Immutable icon reference: a provider GUID and an integer value, plus a flag saying whether an
' icon exists at all. All three are set only in the constructor, so none of these properties
' raises change notification.
Imports IxbeDor.Interfaces

Namespace Classes
Public Class IconItem
    Inherits ViewModelBase
    Implements IIconItem

    Private _hasIcon As Boolean
    Private _iconProviderGuid As Guid
    Private _iconValue As Integer

    ''' <summary>
    ''' hasIcon defaults to True, so a caller wanting an item without an icon must pass False.
    ''' </summary>
    Public Sub New(iconProviderGuid As Guid, iconValue As Integer, Optional hasIcon As Boolean = True)
        Me._iconProviderGuid = iconProviderGuid
        Me._iconValue = iconValue
        Me._hasIcon = hasIcon
    End Sub

#Region "IIconItem Implementation"
    ReadOnly Property HasIcon As Boolean Implements IIconItem.HasIcon
        Get
            Return _hasIcon
        End Get
    End Property

    ReadOnly Property IconProviderGuid As Guid Implements IIconItem.IconProviderGuid
        Get
            Return _iconProviderGuid
        End Get
    End Property

    ReadOnly Property IconValue As Integer Implements IIconItem.IconValue
        Get
            Return _iconValue
        End Get
    End Property

#End Region

End Class
End Namespace
