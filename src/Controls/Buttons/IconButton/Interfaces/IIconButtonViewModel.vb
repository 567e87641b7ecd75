Imports IxbeDor.Interfaces

Namespace Controls.Buttons.IconButton.Interfaces
    ''' <summary>
    ''' What an icon button shows: its header (the tool tip) and the icon that the
    ''' ImageValueConverter finds by provider Guid and icon value.
    ''' </summary>
    Public Interface IIconButtonViewModelBase
        Inherits INamedItem, IIconItem
    End Interface

    ''' <summary>
    ''' An icon button that runs a permission-aware command with its CommandParameter when clicked.
    ''' </summary>
    Public Interface IIconButtonViewModel
        Inherits IIconButtonViewModelBase, ICommandHolder
    End Interface
End Namespace
