' Contract for a view model that pairs a searchable tree with a content area, resolves views by
' type and builds a title on demand.
Imports System.ComponentModel
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Frames.Workspace.Modules.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Controls.TreePresenter.Interfaces
    Public Interface ITreePresenterViewModel
        Inherits INotifyPropertyChanged

        ReadOnly Property SearchableTreeViewModel As ISearchableTreeViewModel
        ReadOnly Property Content As IUpdateReceiver
        ReadOnly Property ViewFinder As IViewFinder(Of Type)

        Function GenerateTitle() As String

    End Interface
End Namespace
