Namespace Interfaces
    ''' <summary>
    ''' Interfejs dla mechanizmu tabel stałych - używany przez Combo
    ''' </summary>
    Public Interface ITypeProvider
        ''' <summary>
        ''' Provides information about the type to fetch the list.
        ''' </summary>
        ''' <value>The type.</value>
        ReadOnly Property Type As Type
    End Interface
End Namespace
