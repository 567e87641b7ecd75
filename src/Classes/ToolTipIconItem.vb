' Adds a fixed tooltip string to an icon item. The provider GUID, icon value and hasIcon flag go
' to IconItem, and the text is kept for IToolTipItem.
Imports System
Imports IxbeDor.Interfaces
Imports EvvaLinCommon.ManagedEnums

Namespace Classes

    public Class ToolTipIconItem
        Inherits IconItem
        Implements IToolTipItem

        Public Sub New(iconProviderGuid As Guid, iconValue As Integer, toolTip As String, Optional hasIcon As Boolean = True)
            MyBase.New(iconProviderGuid, iconValue, hasIcon)

            _toolTip = toolTip
        End Sub

        ''' <summary>
        ''' Assigned only in the constructor, so the tooltip cannot change afterwards.
        ''' </summary>
        Private _toolTip As String

        Public ReadOnly Property ToolTip As String Implements IToolTipItem.ToolTip
            Get
                Return _toolTip
            End Get
        End Property
    End Class

End Namespace
