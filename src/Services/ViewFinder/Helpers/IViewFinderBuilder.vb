' Final builder step, which produces a view finder keyed by Type.
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Services.ViewFinder.Helpers
    Public Interface IViewFinderBuilder
        Function Build() As IViewFinder(Of Type)
    End Interface
End Namespace
