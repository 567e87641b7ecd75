' Describes an icon by name, description and WPF ImageSource, all settable.
Imports System.Windows.Media

Namespace Services.IconService.Interfaces
    Public Interface IIconInfo
        Property IconName() As String
        Property Description() As String
        Property Image() As ImageSource
    End Interface
End Namespace
