Namespace Services.ViewFinder.Classes


    ''' <summary>
    ''' Generates <see cref="TypeViewFinder"/> views
    ''' </summary>
    Public Class TypeViewFinderFactory
        Implements Interfaces.IViewFinderFactory(Of Type)

        ''' <summary>
        ''' Creates a new TypeViewFinder
        ''' </summary>
        ''' <returns>A new, empty TypeViewFinder</returns>
        Public Overridable Function Create() As Interfaces.IViewFinder(Of Type) Implements Interfaces.IViewFinderFactory(Of Type).Create
            ' Always a plain TypeViewFinder with no mappings. StandardViewFinderFactory overrides
            ' this to add its defaults.
            Return New TypeViewFinder
        End Function
    End Class
End Namespace
