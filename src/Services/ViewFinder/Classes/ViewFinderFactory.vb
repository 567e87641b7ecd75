Namespace Services.ViewFinder.Classes

    ''' <summary>
    ''' Generates <see cref="Classes.ViewFinder(Of TKey)"/> views
    ''' </summary>
    Public Class ViewFinderFactory
        Implements Interfaces.IViewFinderFactory

        ''' <summary>
        ''' Creates a new <see cref="Classes.ViewFinder(Of TKey)"/>
        ''' </summary>
        ''' <typeparam name="TKey">Lookup key Type</typeparam>
        ''' <returns>New, empty <see cref="Classes.ViewFinder(Of TKey)"/></returns>
        Public Overridable Function Create(Of TKey)() As Interfaces.IViewFinder(Of TKey) Implements Interfaces.IViewFinderFactory.Create
            Return New ViewFinder(Of TKey)
        End Function
    End Class

End Namespace
