' A TreeView that copies its selected item into the bindable SelectedNode property whenever the
' selection changes to an LTTreeViewItem.
Imports System.Windows
Imports System.Windows.Controls
Imports IxbeDor.Controls.SelectedNodeTreeView.Classes

Namespace Controls.SelectedNodeTreeView
Public Class SelectedNodeTreeView
	Inherits TreeView

	''' <summary>
	''' Registered without metadata, so the default value is Nothing.
	''' </summary>
	Public Shared ReadOnly SelectedNodeProperty As DependencyProperty = DependencyProperty.Register("SelectedNode", GetType(LTTreeViewItem), GetType(SelectedNodeTreeView))
	Public Property SelectedNode() As LTTreeViewItem
		Get
			Return DirectCast(Me.GetValue(SelectedNodeProperty), LTTreeViewItem)
		End Get
		Set(value As LTTreeViewItem)
			Me.SetValue(SelectedNodeProperty, value)
		End Set
	End Property

	Public Sub New()
        ' INLINED SET TO USE WITH BINDING IN XAML (IT WAS NOT SAVING BINDING SO I MADE A WORK AROUND)
	End Sub

    ''' <summary>
    ''' The copy runs one way only: setting SelectedNode selects nothing in the tree. Clearing the
    ''' selection or selecting another type leaves SelectedNode at its previous value.
    ''' </summary>
    Private Sub SelectedNodeTreeView_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles Me.SelectedItemChanged
        If e.NewValue IsNot Nothing AndAlso TypeOf e.NewValue Is LTTreeViewItem Then
            SelectedNode = DirectCast(e.NewValue, LTTreeViewItem)
        End If

    End Sub
End Class
End Namespace
