Imports IxbeDor.Interfaces


Namespace Integrations.Interfaces
    ''' <summary>
    ''' Provides a link between all the subscreens of the control center. This contains everything needed to generate
    ''' a manner in which the user can move from any subscreen to any other.
    ''' </summary>
    Public Interface IContextMenuItem

#Region "Parent Menu Item Properties"

        ''' <summary>
        ''' The ControlCenter.Type to be tagged to this parent menu item type.
        ''' </summary>
        ReadOnly Property ObjectType As Type

        ''' <summary>
        ''' The object Guid that this menu item corresponds to. Used to find the appropriately tagged sub screen integrations.
        ''' </summary>
        ReadOnly Property Guid As Guid

        ''' <summary>
        ''' The header of this menu item.
        ''' </summary>
        ReadOnly Property Text As String

        ''' <summary>
        ''' The permission-aware command that runs when this item is chosen.
        ''' </summary>
        ReadOnly Property Command As IPermissionCommand

        ''' <summary>
        ''' Values are explicit and not contiguous: 4, 6 and 8 to 12 are skipped. Never renumber
        ''' them or convert by position.
        ''' </summary>
        Enum Type
            Computer = 1
            Location = 2
            Client = 3
            NetworkDevice = 5
            Group = 7
            Contact = 13
            User = 14
            Script = 15
            Search = 16
            SearchFolder = 17
            Dataview = 18
            ScriptFolder = 19
            UserFolder = 20
        End Enum

#End Region

    End Interface


End Namespace
