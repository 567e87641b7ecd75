' Describes one dialog button through its header text, the DialogResult it stands for, and whether
' it can execute; it is disposable.
Imports IxbeDor.Services.WindowService.Enums

Namespace Services.WindowService.Interfaces
    Public Interface IDialogButton
        Inherits IDisposable
        ReadOnly Property Header As String
        ReadOnly Property DialogResult As Enums.DialogResult
        ReadOnly Property CanExecute As Boolean
    End Interface
End Namespace
