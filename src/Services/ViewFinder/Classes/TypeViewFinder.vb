Imports System.Windows

Namespace Services.ViewFinder.Classes

    ''' <summary>
    ''' A specialization of <see cref="Classes.ViewFinder(Of TKey)"/> that supports inheritance
    ''' </summary>
    Public Class TypeViewFinder
        Inherits ViewFinder(Of Type)

        ''' <summary>
        ''' Initializes a new instance of <see cref="TypeViewFinder"/>
        ''' </summary>
        Friend Sub New()

        End Sub

        ''' <summary>
        ''' Provides a <see cref="FrameworkElement">view</see> corresponding to a provided <typeparamref name="Type"/>
        ''' </summary>
        ''' <param name="key">Lookup Key</param>
        ''' <returns>On Lookup match, the associated <see cref="FrameworkElement">view</see> (Generated)</returns>
        ''' <exception cref="KeyNotFoundException">Thrown when Key or matching inheritance key is not found</exception>
        Public Overrides Function ProvideView(key As Type) As FrameworkElement
            ' An exact key wins over inheritance. A null key makes ContainsKey throw
            ' ArgumentNullException.
            If Not Lookup.ContainsKey(key) Then

                ' The first key in dictionary enumeration order that the requested type can be
                ' assigned to is used. When several registered base types or interfaces match,
                ' that order decides which view is built.
                For Each LAKey In Lookup.Keys
                    If LAKey.IsAssignableFrom(key) Then Return CreateView(Lookup(LAKey))
                Next
            Else
                Return CreateView(Lookup(key))
            End If

            Throw New KeyNotFoundException($"{NameOf(TypeViewFinder)}.{NameOf(ProvideView)}: No direct or inheritance match found for key {key}")
        End Function


    End Class
End Namespace
