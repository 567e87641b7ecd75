' Builds a type-based view finder in stages. ViewFinder starts an empty builder, each
' WithProviderType returns a new builder with one more type, AndNoMoreTypes moves to the provider
' stage, WithProviderList attaches the provider list, and Build registers the matching providers.
' WithProviderType and WithProviderList copy the type list into a new builder, so later calls do
' not change an earlier builder's types.
Imports IxbeDor.Integrations.ViewProvider.Interfaces
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Services.ViewFinder.Helpers
    Public Class TypeViewFinderBuilder
        Implements IProviderTypeHolder, IProviderListHolder, IViewFinderBuilder

        Private providerTypes As IList(Of Type)
        Private providers As ArrayList
        Private Sub New()
            providerTypes = New List(Of Type)
            providers = New ArrayList
        End Sub


#Region "Interfaces.IViewFinderBuilder"
        Public Shared Function ViewFinder() As IProviderTypeHolder
            Return New TypeViewFinderBuilder
        End Function

        Public Function WithProviderType(ByVal type As System.Type) As IProviderTypeHolder Implements IProviderTypeHolder.WithProviderType
            Return New TypeViewFinderBuilder() With {.providerTypes = New List(Of Type)(providerTypes) From {type}}
        End Function

        Public Function AndNoMoreTypes() As IProviderListHolder Implements IProviderTypeHolder.AndNoMoreTypes
            Return Me
        End Function

        Public Function WithProviderList(ByVal providers As ArrayList) As IViewFinderBuilder Implements IProviderListHolder.WithProviderList
            Return New TypeViewFinderBuilder() With {.providerTypes = New List(Of Type)(providerTypes), .providers = providers}
        End Function

        Public Function Build() As IViewFinder(Of Type) Implements IViewFinderBuilder.Build
            Dim finder As IViewFinder(Of Type) = New IxbeDor.Services.ViewFinder.Classes.TypeViewFinder
            For Each provider As IViewProvider(Of System.Windows.FrameworkElement, Object) In providers
                For Each t In providerTypes
                    ' Example: a provider's CreateDataContext returns a view model class, and one
                    ' collected type is that class or a base of it. Register is then called
                    ' generically with CreateView's return type and passed the data-context type.
                    ' A provider that matches two collected types is registered twice.
                    If t.IsAssignableFrom(provider.[GetType].GetMethod("CreateDataContext").ReturnType) Then
                        finder.[GetType].GetMethod("Register").MakeGenericMethod(New Type() {provider.[GetType].GetMethod("CreateView").ReturnType}).Invoke(finder, New Object() {provider.[GetType].GetMethod("CreateDataContext").ReturnType})
                    End If
                Next
            Next

            Return finder
        End Function
#End Region
    End Class
End Namespace
