' Combo button used as a grid header item, tied to a grid by Guid and initialized from a service
' locator.
Imports IxbeDor.Controls.ComboButton.Interfaces

Namespace Integrations.Interfaces
    Public Interface IGridControlHeaderItem
        Inherits IComboButtonViewModel
        ReadOnly Property Guid As Guid
        ReadOnly Property GridControlGuid As Guid

        Sub Initialize(ByVal serviceLocator As EvvaLin.Interfaces.IServiceLocator)

    End Interface
End Namespace
