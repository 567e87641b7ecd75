Imports IxbeDor.Classes
Imports System.ComponentModel

Namespace Controls.ComboBoxSelector.Interfaces
    ''' <summary>
    ''' Raises PropertyChanged so a changed Prompt reaches the bound view.
    ''' </summary>
    Public Interface IComboBoxSelectorViewModel
        Inherits INotifyPropertyChanged

        ReadOnly Property Prompt As String

    End Interface
End Namespace
