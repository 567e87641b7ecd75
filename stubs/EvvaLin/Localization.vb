' Replacement for the maker's EvvaLin.Interfaces.Localization namespace, which is not served: the
' localization service the host hands in, its culture-change event, and the place it is handed in.
Namespace EvvaLin.Interfaces.Localization
    ''' <summary>
    ''' Raised with CultureChanged when the host switches culture.
    ''' </summary>
    Public Class CultureEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' The host's localized strings, by category and key.
    ''' </summary>
    Public Interface ILocalizationService
        ''' <summary>
        ''' The string of key in category for the current culture. Where none is found it returns
        ''' Nothing when nothingIfMissing is True, else the key.
        ''' </summary>
        Function GetString(category As String, key As String, nothingIfMissing As Boolean) As String

        Event CultureChanged As EventHandler(Of CultureEventArgs)
    End Interface

    ''' <summary>
    ''' Holds the localization service the host hands in for forms and views.
    ''' </summary>
    Public NotInheritable Class FormLocalizer
        Private Sub New()
        End Sub

        Public Shared Property LocalizationService As ILocalizationService
    End Class
End Namespace
