Namespace Controls.TabControl.Classes
<Attributes.PleaseUpdateBeforePublicFacing("Event handler property leak")>
Public Class GridControlTabItem
    Inherits TabItem

    Public Sub New(header As String, content As GridControl.Interfaces.IVolatileGridControlViewModel)
        MyBase.New(header, content, True, True)
        ' Listening to the content lets the computed Header be refreshed whenever the grid's item
        ' count changes.
        AddHandler content.PropertyChanged, AddressOf OnContentPropertyChanged
    End Sub

    Public Overrides ReadOnly Property Header As String
        Get
            ' The base header is joined to the count with one space, so "Orders" with 42 items
            ' reads "Orders 42"; DirectCast throws if Content does not implement
            ' IGridControlViewModel.
            Return String.Format("{0} {1}", MyBase.Header, DirectCast(Content, GridControl.Interfaces.IGridControlViewModel).TotalItemCount)
        End Get
    End Property

    ''' <summary>
    ''' Only a TotalItemCount change refreshes the computed Header.
    ''' </summary>
    Private Sub OnContentPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' The property name is matched exactly, so any other change is ignored.
        If e.PropertyName = "TotalItemCount" Then
            NotifyPropertyChanged("Header")
        End If
    End Sub
End Class
End Namespace
