' Builder step that takes the provider list and returns the final builder.
Namespace Services.ViewFinder.Helpers
    Public Interface IProviderListHolder
        Function WithProviderList(providers As ArrayList) As IViewFinderBuilder
    End Interface
End Namespace
