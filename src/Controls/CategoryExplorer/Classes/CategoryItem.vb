Imports IxbeDor.Controls.CategoryExplorer.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer.Classes
Public Class CategoryItem
    Inherits CategoryExplorerObject
    Implements Interfaces.ICategoryItem

    Private _isFavorite As Boolean
    Public Overloads Property IsFavorite As Boolean Implements Interfaces.ICategoryItem.IsFavorite
        Get
            Return _isFavorite
        End Get
        Set(value As Boolean)
            SetProperty(_isFavorite, value, "IsFavorite")
        End Set
    End Property

    Public Sub New (text As String, guid As Guid, command As IPermissionCommand, Optional toolTip As String = Nothing)
        MyBase.New (text, guid, command, toolTip)
    End Sub

    ''' <summary>
    ''' Overrides the base Clone, so a call through ICloneable or a CategoryExplorerObject reference
    ''' also returns a CategoryItem. IsFavorite is not copied.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New CategoryItem(Header, Guid, Command, ToolTip) With {
            .AdditionalData = AdditionalData
        }
    End Function
End Class
End Namespace
