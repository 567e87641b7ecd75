' Identifies an icon source by Guid and name and exposes its icons as a WPF ResourceDictionary.
Imports System.Windows

Namespace Services.IconService.Interfaces
    Public Interface IIconProvider
        ReadOnly Property Guid() As Guid
        ReadOnly Property IconDictionary() As ResourceDictionary
        ReadOnly Property ProviderName() As String
    End Interface
End Namespace
