' Contract for an integration that supplies a maximized monitor tile: it is initialized with the
' host and returns its titled view model paired with the element that displays it.
Imports System.Windows
Imports EvvaLin.Interfaces
Imports IxbeDor.Classes
Imports IxbeDor.Integrations.ViewProvider.Interfaces
Imports IxbeDor.Interfaces

Public Interface IMonitorMaxTileUIIntegration
    Sub Initialize(ByVal host As IControlCenter)
    Function GetMonitorMaxTileUIIntegration() As KeyValuePair(Of IMonitorMaxTileUIIntegrationViewModel, FrameworkElement)
End Interface

Public Interface IMonitorMaxTileUIIntegrationViewModel
    Property Title As String
End Interface
