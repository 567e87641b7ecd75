Namespace Services.WindowService.Interfaces
    Public Interface IWindowServiceProvider
        ''' <summary>
        ''' Read-only, so callers can get the window service but not replace it through this
        ''' interface.
        ''' </summary>
        ReadOnly Property WindowService As IWindowService
    End Interface
End Namespace
