' Once the grid has loaded, selects the first item of its items source, but only when nothing is
' selected yet. The behavior subscribes to Loaded when it attaches and unsubscribes when it
' detaches.
Imports System.Collections
Imports System.Windows
Imports DevExpress.Mvvm.UI.Interactivity
Imports DevExpress.Xpf.Controls
Imports DevExpress.Xpf.Grid

Namespace MarkupExtensions

Public Class GridControlRowSelectionBehavior
    Inherits Behavior(Of GridControl)
    Protected Overrides Sub OnAttached()
        MyBase.OnAttached()
        AddHandler Me.AssociatedObject.Loaded, AddressOf Loaded_Handler
    End Sub

    Protected Overrides Sub OnDetaching()
        MyBase.OnDetaching()
        RemoveHandler Me.AssociatedObject.Loaded, AddressOf Loaded_Handler
    End Sub

    Private Sub Loaded_Handler(sender As Object, e As EventArgs)
        Dim iEnum As IEnumerable = TryCast(Me.AssociatedObject.ItemsSource, IEnumerable)
        ' Grids with no enumerable items source, no selection collection or an existing selection
        ' are left alone. An empty source gives Nothing through ElementAtOrDefault.
        If iEnum IsNot Nothing AndAlso Me.AssociatedObject.SelectedItems IsNot Nothing AndAlso Me.AssociatedObject.SelectedItems.Count <= 0 Then
            Me.AssociatedObject.SelectedItem = iEnum.Cast(Of Object).ElementAtOrDefault(0)
        End If
    End Sub
End Class

End Namespace
