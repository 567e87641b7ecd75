' Code-behind for a presenter that pairs a searchable tree with a header. When the selection
' changes, it passes the new item to the view model's Content and regenerates the header text.
' After a rename, it only regenerates the header.
Imports System.Windows
Imports IxbeDor.Controls.SearchableTree.Enums
Imports IxbeDor.Controls.SearchableTree.Classes
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Controls.TreePresenter.Interfaces

Namespace Controls.TreePresenter
Public Class TreePresenter
    ''' <summary>
    ''' Registered read-only, so with the key kept private only this class can set HeaderText, while
    ''' HeaderTextProperty stays readable for bindings.
    ''' </summary>
    Private Shared ReadOnly HeaderTextPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("HeaderText", GetType(String), GetType(TreePresenter), New PropertyMetadata())
    Friend Shared ReadOnly HeaderTextProperty As DependencyProperty = HeaderTextPropertyKey.DependencyProperty

    Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

    Friend Property HeaderText As String
        Get
            Return DirectCast(Me.GetValue(HeaderTextProperty), String)
        End Get
        Private Set(value As String)
            Me.SetValue(HeaderTextPropertyKey, value)
        End Set
    End Property

    ''' <summary>
    ''' DirectCast throws if DataContext is another type. If DataContext is Nothing, both handlers
    ''' fail on the member access.
    ''' </summary>
    Private ReadOnly Property ViewModel As ITreePresenterViewModel
        Get
            Return DirectCast(DataContext, ITreePresenterViewModel)
        End Get
    End Property

    ''' <summary>
    ''' Content is updated first and the title is generated afterwards.
    ''' </summary>
    Private Sub SearchableTree_SelectedItemChanged(sender As Object, e As SelectedItemChangedEventArgs)
        Me.ViewModel.Content.Update(e.Item)
        Me.HeaderText = Me.ViewModel.GenerateTitle()
    End Sub

    Private Sub SearchableTree_TreeItemRenamed(sender As Object, e As TreeItemRenamedEventArgs)
        Me.HeaderText = Me.ViewModel.GenerateTitle()
    End Sub

End Class
End Namespace
