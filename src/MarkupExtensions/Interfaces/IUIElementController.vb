Namespace MarkupExtensions.Interfaces
    ''' <summary>
    ''' Aktualnie uzywany tylko przez UiElementController.
    ''' </summary>
    Public Interface IUIElementController
        ''' <summary>
        ''' Exposes a single routed event with the standard RoutedEventHandler signature.
        ''' </summary>
        Event FocusEventHandler As System.Windows.RoutedEventHandler
    End Interface
End Namespace
