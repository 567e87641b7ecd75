' A dialog view model that supplies its own DevExpress UICommand buttons.
Imports DevExpress.Mvvm

Namespace Services.Interfaces
    Public Interface IPredefinedButtonsDialogViewModel
        ReadOnly Property UICommands As IEnumerable(Of UICommand)
    End Interface
End Namespace
