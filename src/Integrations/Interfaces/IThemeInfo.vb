Imports System.Windows

Namespace Integrations.Interfaces

    ''' <summary>
    ''' Provides UI specific information facilitating consistent theming between plugins and host application
    ''' </summary>
    Public Interface IThemeInfo
        ''' <summary>
        ''' Settable, so a plugin can be handed the host's resource dictionary.
        ''' </summary>
        Property ThemeLibrary As ResourceDictionary

        ReadOnly Property ComputerScreen_Connected_SolidColorBrush As Media.SolidColorBrush
        ReadOnly Property ComputerScreen_UnknownConnection_SolidColorBrush As Media.SolidColorBrush
        ReadOnly Property ComputerScreen_NotConnected_SolidColorBrush As Media.SolidColorBrush
        ReadOnly Property ComputerScreen_Disabled_SolidColorBrush As Media.SolidColorBrush

        ''' <summary>
        ''' Typed lookup of a theme resource by its key.
        ''' </summary>
        Function LookupResource(Of T)(ByVal key As String) As T
    End Interface
End Namespace
