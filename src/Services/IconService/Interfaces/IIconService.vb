' Declares the registration of an IIconProvider.
Namespace Services.IconService.Interfaces
    Public Interface IIconService
        Sub Register(provider As IIconProvider)
    End Interface
End Namespace
