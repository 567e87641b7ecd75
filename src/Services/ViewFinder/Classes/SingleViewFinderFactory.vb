Namespace Services.ViewFinder.Classes


    ''' <summary>
    ''' Generates <see cref="SingleViewFinder(Of TKey)"/> classes
    ''' </summary>
    ''' <typeparam name="TKey">Lookup Key Type</typeparam>
    Public Class SingleViewFinderFactory(Of TKey)
        Implements Interfaces.ISingleViewFinderFactory(Of TKey)

        Public Function Create() As Interfaces.ISingleViewFinder(Of TKey) Implements Interfaces.ISingleViewFinderFactory(Of TKey).Create
            ' Each call returns a separate, unregistered finder, so Register can be called once on
            ' each.
            Return New SingleViewFinder(Of TKey)
        End Function
    End Class
End Namespace
