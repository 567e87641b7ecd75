' Holds a message, a sequence of items and the chosen item for a dialog, and raises
' PropertyChanged when any of them takes a new value so that bound views update. Every setter goes
' through the shared Set helper, which writes the backing field and raises the event only on a
' real change.
Imports System.Runtime.CompilerServices

<Obsolete("Use Controls.ComboBoxSelector instead", True)>
Public Class ComboBoxDialogViewModel

    Implements System.ComponentModel.INotifyPropertyChanged

    Private _itemsSource As IEnumerable(Of Object)
    Private _selectedItem As Object
    Private _message As String

    Public Property Message As String
        Get
            Return Me._message
        End Get
        Set(ByVal value As String)
            Me.Set(Of String)(Me._message, value, "Message")
        End Set
    End Property

    Public Property SelectedItem As Object
        Get
            Return Me._selectedItem
        End Get
        Set(ByVal value As Object)
            Me.Set(Of Object)(Me._selectedItem, value, "SelectedItem")
        End Set
    End Property

    Public Property ItemsSource As IEnumerable(Of Object)
        Get
            Return Me._itemsSource
        End Get
        Set(ByVal value As IEnumerable(Of Object))
            Me.Set(Of IEnumerable(Of Object))(Me._itemsSource, value, "ItemsSource")
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the stored value changed. Storage is ByRef, so the caller's backing
    ''' field is written directly. Two Nothing values, or values equal by Object.Equals, leave the
    ''' field alone and raise no event. The setters pass the property name explicitly, so
    ''' CallerMemberName supplies it only for callers that omit it.
    ''' </summary>
    Protected Function [Set](Of TValue)(ByRef storage As TValue, ByVal value As TValue, <CallerMemberName> Optional ByVal propertyName As String = Nothing) As Boolean
        If storage Is Nothing AndAlso value Is Nothing OrElse Object.Equals(storage, value) Then
            Return False
        End If
        storage = value
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        Return True
    End Function

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
