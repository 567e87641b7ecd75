Namespace Interfaces
    ''' <summary>
    ''' An item that knows the item holding it. Parent is settable, so holders can link their
    ''' children after building them.
    ''' </summary>
    Public Interface IChild(Of T)
        Property Parent As T
    End Interface
End Namespace
