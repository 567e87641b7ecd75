Namespace Interfaces
    ''' <summary>
    ''' An item shown with an icon, found through the icon service by provider Guid and icon value.
    ''' </summary>
    Public Interface IIconItem
        ReadOnly Property HasIcon As Boolean
        ReadOnly Property IconProviderGuid As Guid
        ReadOnly Property IconValue As Integer
    End Interface
End Namespace
