' Builds a type-keyed view finder that comes preloaded with the library's own control views. It
' takes the empty finder from the base factory and maps six view-model interfaces to their
' controls. Each call returns a fresh finder, so one caller's registrations never reach another's.
Imports IxbeDor.Controls.GridControl
Imports IxbeDor.Controls.GridControl.Interfaces
Imports IxbeDor.Controls.TabControl
Imports IxbeDor.Controls.TabControl.Interfaces
Imports IxbeDor.Controls.TreePresenter
Imports IxbeDor.Controls.TreePresenter.Interfaces
Imports IxbeDor.Controls.ComboButton
Imports IxbeDor.Controls.ComboButton.Interfaces
Imports IxbeDor.Controls.SearchableTree
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Controls.TreeSelector
Imports IxbeDor.Controls.TreeSelector.Interfaces
Namespace Services.ViewFinder.Classes

    ''' <summary>
    ''' Generates <see cref="TypeViewFinder"/> classes that include standard mappings
    ''' </summary>
    Public Class StandardViewFinderFactory
        Inherits TypeViewFinderFactory

        Public Overrides Function Create() As Interfaces.IViewFinder(Of Type)
            Dim LFinder = MyBase.Create()

            ' Register rejects a duplicate key, so an override that adds its own mappings must use
            ' different interface keys.
            LFinder.Register(Of GridControl)(GetType(IGridControlViewModel))
            LFinder.Register(Of TabControl)(GetType(ITabControlViewModel))
            LFinder.Register(Of TreePresenter)(GetType(ITreePresenterViewModel))
            LFinder.Register(Of ComboButton)(GetType(IComboButtonViewModel))
            LFinder.Register(Of SearchableTree)(GetType(ISearchableTreeViewModel))
            LFinder.Register(Of TreeSelector)(GetType(ITreeSelectorViewModel))

            Return LFinder
        End Function
    End Class
End Namespace
