' Base for view models that raise PropertyChanged for an explicit name or for the caller's member
' name. SetProperty stores a new value and notifies only when that value differs from the old one.
Imports System.ComponentModel

Public MustInherit Class ViewModelBase
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Protected Sub NotifyPropertyChanged(Of T)(ByRef field As T, <Runtime.CompilerServices.CallerMemberName> Optional ByVal name As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Protected Function SetProperty(Of T)(ByRef field As T, value As T, <Runtime.CompilerServices.CallerMemberName> Optional name As String = Nothing) As Boolean
        ' With field 5 and value 5 this returns False and raises no event; with value 6 the field
        ' becomes 6, the event fires for the calling property and True is returned.
        If EqualityComparer(Of T).Default.Equals(field, value) Then
            Return False
        End If
        ' Assigned before notifying, so handlers that read the property already see the new value.
        field = value
        NotifyPropertyChanged(name)
        Return True
    End Function
End Class
