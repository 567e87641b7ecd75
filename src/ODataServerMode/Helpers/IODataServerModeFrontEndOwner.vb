Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' Powinien byc zimplementowany przez ViewModel odpowiedzialny za FrontEnd dla Grida oraz budowanie
    ''' source do treeView jesli chcemy go podpiać do GridControla.
    ''' </summary>
    Public Interface IODataServerModeFrontEndOwner
        ''' <summary>
        ''' Returns True once the owner is ready; implementers decide what readiness means.
        ''' </summary>
        Function IsReadyForTakeOff() As Boolean
    End Interface
End Namespace
