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
    ''' Hides the base Clone rather than overriding it. A call through ICloneable or a
    ''' CategoryExplorerObject reference runs the base version and returns a CategoryExplorerObject.
    ''' IsFavorite is not copied.
    ''' </summary>
    Public Overridable Shadows Function Clone() As Object
        Return New CategoryItem(Header, Guid, Command, ToolTip) With {
            .AdditionalData = AdditionalData
        }
    End Function
End Class
End Namespace
