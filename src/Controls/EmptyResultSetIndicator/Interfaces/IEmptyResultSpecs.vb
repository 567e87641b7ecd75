' Contract for what to show when a result set is empty, with change notification.
Imports System.ComponentModel

Namespace Controls.EmptyResultSetIndicator.Interfaces
    Public Interface IEmptyResultSpecs
        Inherits INotifyPropertyChanged


        ReadOnly Property ShowEmptyResultImage As Boolean
        ReadOnly Property EmptyResultDisplayMessage As String

    End Interface
End Namespace
