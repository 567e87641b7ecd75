' Builder step in which WithProviderType chains repeatedly and AndNoMoreTypes moves on to the
' provider-list step.
Namespace Services.ViewFinder.Helpers
    Public Interface IProviderTypeHolder
        Function WithProviderType(type As Type) As IProviderTypeHolder
        Function AndNoMoreTypes() As IProviderListHolder
    End Interface
End Namespace
