' Contract for a dialog that selects from a searchable tree, with a caption and a check on whether
' the default button may run.
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Controls.TreeSelector.Interfaces
    Public Interface ITreeSelectorViewModel
        Inherits IDialogButtonProvider

        ReadOnly Property Caption As String

        ReadOnly Property SearchableTreeViewModel As ISearchableTreeViewModel

        Function CanDefaultButtonExecute() As Boolean
    End Interface
End Namespace
