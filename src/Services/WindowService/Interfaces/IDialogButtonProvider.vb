' Supplies a dialog's buttons as a bindable collection along with a ShowClose flag, and supports
' change notification and disposal.
Imports System.ComponentModel
Imports IxbeDor.Interfaces

Namespace Services.WindowService.Interfaces
    Public Interface IDialogButtonProvider
        Inherits INotifyPropertyChanged, IDisposable
        ReadOnly Property Buttons As IBindableCollection(Of IDialogButton)
        ReadOnly Property ShowClose As Boolean
    End Interface
End Namespace
