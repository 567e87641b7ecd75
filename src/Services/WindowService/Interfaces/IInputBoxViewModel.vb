' View model contract for an input box, which supplies its own dialog buttons through
' IDialogButtonProvider; UserInput is its only writable property.
Imports System.ComponentModel
Imports IxbeDor.Services.WindowService.Enums

Namespace Services.WindowService.Interfaces
    Public Interface IInputBoxViewModel
        Inherits INotifyPropertyChanged, IDisposable, IDialogButtonProvider

        ReadOnly Property BoxType As InputBoxType
        ReadOnly Property HintText As String
        ReadOnly Property Question As String
        Property UserInput As String
        ReadOnly Property ShowQuestion As Boolean
        ReadOnly Property IsReadOnly As Boolean
    End Interface
End Namespace
