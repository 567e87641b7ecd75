' Holds the view model behind a combo-box selector: a prompt fixed at construction and, in the
' generic subclass, a bindable item list plus a selected item whose setter goes through
' SetProperty for change notification. The generic constructor fills the list once when items are
' passed, with collection-change notifications suppressed during that fill.
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.ComboBoxSelector.Interfaces

Namespace Controls.ComboBoxSelector.Classes
Public MustInherit Class ComboBoxSelectorViewModel
    Inherits ViewModelBase
    Implements IComboBoxSelectorViewModel

    Sub New(ByVal prompt As String)
        _prompt = prompt
    End Sub

    Private _prompt As String
    Public ReadOnly Property Prompt As String Implements IComboBoxSelectorViewModel.Prompt
        Get
            Return _prompt
        End Get
    End Property

End Class

Public Class ComboBoxSelectorViewModel(Of T)
    Inherits ComboBoxSelectorViewModel
    Implements IComboBoxSelectorViewModel(Of T)

    Sub New(ByVal prompt As String, Optional items As IEnumerable(Of T) = Nothing)
        MyBase.New(prompt)
        If Not items Is Nothing Then
            ' The flag is set only around the initial fill and cleared straight after, so later
            ' edits to Items are not affected by it.
            _items.SuppressCollectionChanged = True
            _items.ReplaceWith(items, False)
            _items.SuppressCollectionChanged = False
        End If
    End Sub

    Private _items As New IxbeDor.Classes.BindableCollection(Of T)
    Public ReadOnly Property Items As IBindableCollection(Of T) Implements IComboBoxSelectorViewModel(Of T).Items
        Get
            Return _items
        End Get
    End Property

    Private _selectedItem As T
    Public Property SelectedItem As T Implements IComboBoxSelectorViewModel(Of T).SelectedItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As T)
            SetProperty(_selectedItem, value, NameOf(SelectedItem))
        End Set
    End Property

End Class

End Namespace
