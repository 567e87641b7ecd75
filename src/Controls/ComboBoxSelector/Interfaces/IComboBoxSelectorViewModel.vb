Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports System.ComponentModel

Namespace Controls.ComboBoxSelector.Interfaces
    ''' <summary>
    ''' Raises PropertyChanged so a changed Prompt reaches the bound view.
    ''' </summary>
    Public Interface IComboBoxSelectorViewModel
        Inherits INotifyPropertyChanged

        ReadOnly Property Prompt As String

    End Interface

    ''' <summary>
    ''' The items offered under the prompt and the one chosen among them.
    ''' </summary>
    Public Interface IComboBoxSelectorViewModel(Of T)
        Inherits IComboBoxSelectorViewModel

        ReadOnly Property Items As IBindableCollection(Of T)
        Property SelectedItem As T
    End Interface
End Namespace
