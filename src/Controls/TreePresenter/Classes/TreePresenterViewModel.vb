' Pairs a searchable tree with a content receiver: Update forwards data to the content, and
' GenerateTitle builds a title from the tree's current selection. The view finder comes from the
' given factory or from the standard one, and is exposed alongside the tree and content for the
' view to use.
Imports IxbeDor.Controls.SearchableTree
Imports IxbeDor.Interfaces

Namespace Controls.TreePresenter.Classes
    Public Class TreePresenterViewModel : Inherits ViewModelBase
        Implements Interfaces.ITreePresenterViewModel
        Implements IUpdateReceiver

#Region "Constructor"

        ''' <summary>
        ''' content must be set before Update is called, and treeViewModel must be set before
        ''' GenerateTitle is called, because neither method checks for Nothing.
        ''' </summary>
        Public Sub New(treeViewModel As SearchableTree.Interfaces.ISearchableTreeViewModel, content As IUpdateReceiver, Optional viewFinderFactory As Services.ViewFinder.Interfaces.IViewFinderFactory(Of Type) = Nothing)
            _treeViewModel = treeViewModel
            _content = content
            If viewFinderFactory IsNot Nothing Then
                _viewFinder = viewFinderFactory.Create()
            Else
                _viewFinder = New Services.ViewFinder.Classes.StandardViewFinderFactory().Create()
            End If
        End Sub

#End Region

#Region "Private variables"

        Private _content As IUpdateReceiver
        Private _treeViewModel As SearchableTree.Interfaces.ISearchableTreeViewModel
        Private _viewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of Type)

#End Region

#Region "Public properties"

        Public ReadOnly Property Content As IUpdateReceiver Implements Interfaces.ITreePresenterViewModel.Content
            Get
                Return _content
            End Get
        End Property

        Public ReadOnly Property SearchableTreeViewModel As SearchableTree.Interfaces.ISearchableTreeViewModel Implements Interfaces.ITreePresenterViewModel.SearchableTreeViewModel
            Get
                Return _treeViewModel
            End Get
        End Property

        Public ReadOnly Property ViewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of Type) Implements Interfaces.ITreePresenterViewModel.ViewFinder
            Get
                Return _viewFinder
            End Get
        End Property
#End Region

        Public Sub Update(data As Object) Implements IUpdateReceiver.Update
            ' Unlike TabItem.Update, this passes data on unchanged, including Nothing.
            Content.Update(data)
        End Sub

        ''' <summary>
        ''' Walks from the selected item up through Parent and pushes each header onto a stack,
        ''' because Join enumerates the stack from the last push, which yields root-to-leaf order.
        ''' The loop stops at the item that has no Parent, so the root's header is left out.
        ''' Example: selecting C under B under root R gives "B : C", and selecting R gives an empty
        ''' string.
        ''' </summary>
        Protected Overridable Function GenerateTitle() As String Implements Interfaces.ITreePresenterViewModel.GenerateTitle
            Dim item = SearchableTreeViewModel.SelectedItem
            Dim parts As New Stack(Of String)()
            While item IsNot Nothing AndAlso item.Parent IsNot Nothing
                parts.Push(item.Header)
                item = item.Parent
            End While

            Dim title = String.Join(" : ", parts)
            parts.Clear()
            Return title
        End Function
    End Class
End Namespace
