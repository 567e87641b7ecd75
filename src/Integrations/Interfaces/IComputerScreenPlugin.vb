Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces

    ''' <summary>
    ''' Interface to be implemented when creating a computer screen plugin
    ''' </summary>
    Public Interface IComputerScreenPlugin
        ReadOnly Property Name As String
        ReadOnly Property Guid As Guid
        Property ThemeInfo As IThemeInfo

        ''' <summary>
        ''' Receives the host and the theme. ThemeInfo stays settable afterwards.
        ''' </summary>
        Sub Initialize(ByVal host As IControlCenter6, ByVal themeInfo As IThemeInfo)
        ''' <summary>
        ''' One plugin can return several contexts for the same computer.
        ''' </summary>
        Function GetComputerScreenPluginContexts(ByVal computerId As Integer) As IEnumerable(Of IComputerScreenPluginContext)
    End Interface
End Namespace
