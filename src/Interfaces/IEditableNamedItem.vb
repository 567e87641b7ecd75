' Named item whose header can be edited, with an edit-mode flag and change notification.
Imports System.ComponentModel

Namespace Interfaces
    Public Interface IEditableNamedItem
        Inherits INamedItem, INotifyPropertyChanged

        ReadOnly Property IsEditable As Boolean
        Property InEditMode As Boolean

        Sub UpdateHeader(ByVal value As String)
    End Interface

End Namespace
