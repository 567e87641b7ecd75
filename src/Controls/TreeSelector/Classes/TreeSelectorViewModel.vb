' A dialog view model around a searchable tree. It adds an OK button whose enablement comes from
' CanDefaultButtonExecute and a CANCEL button with no condition. Caption and the tree view model
' are fixed at construction.
Imports IxbeDor.Services.WindowService.Enums
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Controls.TreeSelector.Interfaces
Imports IxbeDor.Services.WindowService.Interfaces
Imports IxbeDor.Controls.SearchableTree.Interfaces

Namespace Controls.TreeSelector.Classes
Public Class TreeSelectorViewModel

    Inherits DialogButtonProviderBase
    Implements ITreeSelectorViewModel

    Public Sub New(searchableTreeViewModel As ISearchableTreeViewModel, caption As String, Optional okButtonText As String = "NEXT")
        MyBase.New(Nothing, False)

        Me._searchableTreeViewModel = searchableTreeViewModel
        Me._caption = caption
        ' The text is upper-cased with the invariant culture, so "next" shows as "NEXT"; passing
        ' Nothing throws here.
        Me.Buttons.Add(New DialogButton(okButtonText.ToUpperInvariant, DialogResult.Ok, AddressOf CanDefaultButtonExecute), False)
        Me.Buttons.Add(New DialogButton("CANCEL", DialogResult.Cancel, Nothing), False)
    End Sub
    Private _searchableTreeViewModel As ISearchableTreeViewModel

    Public ReadOnly Property SearchableTreeViewModel() As ISearchableTreeViewModel Implements ITreeSelectorViewModel.SearchableTreeViewModel
        Get
            Return _searchableTreeViewModel
        End Get
    End Property
    Private _caption As String

    Public ReadOnly Property Caption() As String Implements ITreeSelectorViewModel.Caption
        Get
            Return _caption
        End Get
    End Property
    ''' <summary>
    ''' In CheckBox mode the button is enabled once at least one item is checked. Otherwise it needs
    ''' a selected item that is not in edit mode, so an item being renamed keeps the button
    ''' disabled. Subclasses may override this.
    ''' </summary>
    Public Overridable Function CanDefaultButtonExecute() As Boolean Implements ITreeSelectorViewModel.CanDefaultButtonExecute
        If SearchableTreeViewModel.Mode = SearchableTree.Enums.TreeSelectionMode.CheckBox Then Return SearchableTreeViewModel.CheckedItems.Count > 0
        Return SearchableTreeViewModel.SelectedItem IsNot Nothing AndAlso SearchableTreeViewModel.SelectedItem.InEditMode = False
    End Function

End Class
End Namespace
