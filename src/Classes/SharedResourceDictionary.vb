' Each source Uri is loaded only once per process. The first instance given a Source loads it
' through the base property and stores itself in the shared map. Later instances with the same Uri
' merge the cached dictionary instead of loading the resource again.
Imports System.Windows

Namespace Classes
Public Class SharedResourceDictionary
    Inherits ResourceDictionary

    ''' <summary>
    ''' Internal cache of already loaded dictionaries
    ''' </summary>
    Public Shared SharedDictionaries As IDictionary(Of Uri, ResourceDictionary) = New Dictionary(Of Uri, ResourceDictionary)()

    Private _sourceUri As Uri
    Public Shadows Property Source As Uri
        Get
            Return Me._sourceUri
        End Get
        Set
            Me._sourceUri = value

            If Not [SharedDictionaries].ContainsKey(value) Then
                MyBase.Source = value
                [SharedDictionaries].Add(value, Me)
            Else
                Me.MergedDictionaries.Add([SharedDictionaries](value))
            End If
        End Set
    End Property

End Class
End Namespace
