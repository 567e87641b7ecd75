' Contract for a data tile view that holds separate templates for minimized, normal and maximized
' content.
Imports System.Windows

Namespace Integrations.Interfaces
    Public Interface IDataTileView
        Property MinimizedContentTemplate As DataTemplate
        Property NormalContentTemplate As DataTemplate
        Property MaximizedContentTemplate As DataTemplate
    End Interface
End Namespace
