' Contracts for a tab control. The control parents tab items, tracks the selected one and finds
' views by type. Each tab is a named, selectable update receiver with its own content receiver and
' enabled and visible flags.
Imports IxbeDor.Interfaces
Imports System.Windows
Imports IxbeDor.Services

Namespace Controls.TabControl.Interfaces
    Public Interface ITabControlViewModel
        Inherits IParent(Of ITabItem), IUpdateReceiver

        Property SelectedItem As ITabItem

        ReadOnly Property ViewFinder As ViewFinder.Interfaces.IViewFinder(Of Type)
    End Interface

    Public Interface ITabItem
        Inherits INamedItem, IUpdateReceiver, IListItem

        ReadOnly Property Content As IUpdateReceiver

        ReadOnly Property IsEnabled As Boolean
        ReadOnly Property IsVisible As Boolean
    End Interface
End Namespace
