' A searchable tree item that also carries a ManagedType, fixed by the constructor, and whose
' equality compares key, type and header.
Imports EvvaLin.Interfaces
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.SearchableTree.Classes
    Public Class ManagedTreeItem
        Inherits SearchableTreeItem
        Implements IManagedSearchableTreeItem

        Dim _type As ManagedType
        Public Sub New(ByVal header As String, ByVal key As Integer, type As ManagedType, Optional isEnabled As Boolean = True, Optional isEditable As Boolean = False, Optional command As IPermissionCommand = Nothing, Optional doubleClickCommand As IPermissionCommand = Nothing, Optional showKey As Boolean = False, Optional isSelectable As Boolean = True)
            MyBase.New(header, key, isEnabled, isEditable, command, doubleClickCommand, showKey, isSelectable)
            _type = type
        End Sub
        Public ReadOnly Property Type As ManagedType Implements IManagedSearchableTreeItem.Type
            Get
                Return _type
            End Get
        End Property

        ''' <summary>
        ''' Matches any object implementing the interface, not only this class; for example, two
        ''' items with key 5, the same type and header "A" are equal even if their enabled or
        ''' command settings differ.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim item = TryCast(obj, IManagedSearchableTreeItem)
            If item Is Nothing OrElse item.Key <> Key OrElse item.Type <> Type OrElse item.Header <> Header Then
                Return False
            End If

            Return True
        End Function
    End Class
End Namespace
