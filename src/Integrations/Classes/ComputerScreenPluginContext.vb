' Provides an abstract plugin context bound to one computer for its whole lifetime. The computer
' id is fixed at construction, while the theme info can be replaced at any time. Subclasses supply
' the action items, data tile view models and shortcuts, and react when the computer screen
' closes.
Imports EvvaLin.Interfaces
Imports IxbeDor.Integrations.Interfaces
Imports System.Collections.Generic


Namespace Integrations.Classes
Public MustInherit Class ComputerScreenPluginContext
    Implements IComputerScreenPluginContext


#Region " Private Declarations "

    ''' <summary>
    ''' Assigned only in the constructor, so ComputerID never changes for an instance.
    ''' </summary>
    Private _computerId As Integer
    Private _ThemeInfo As IThemeInfo

#End Region ' Private Declarations


#Region " Abstract Methods "

    Public MustOverride Sub ComputerScreenClosing(sender As Object, e As EventArgs) _
            Implements IComputerScreenPluginContext.ComputerScreenClosing
    Public MustOverride Function GetActionItems() As IEnumerable(Of IActionItemViewModel) _
                                Implements IComputerScreenPluginContext.GetActionItems
    Public MustOverride Function GetDataTileViewModels() As IEnumerable(Of IComputerScreenPluginDataTileViewModel) _
                                Implements IComputerScreenPluginContext.GetDataTileViewModels
    Public MustOverride Function GetShortcuts() As IEnumerable(Of Interfaces.IShortcutItem) _
                                Implements Interfaces.IComputerScreenPluginContext.GetShortcuts

#End Region ' Abstract Methods


#Region " Public Properties "

    Public Sub New(computerId As Integer)
        _computerId = computerId
    End Sub


    Public ReadOnly Property ComputerID As Integer Implements IComputerScreenPluginContext.ComputerID
        Get
            Return _computerId
        End Get
    End Property

    ''' <summary>
    ''' A plain setter with no change notification, because this class does not derive from
    ''' ViewModelBase.
    ''' </summary>
    Public Property ThemeInfo As IThemeInfo Implements IComputerScreenPluginContext.ThemeInfo
        Get
            Return _ThemeInfo
        End Get
        Set(value As IThemeInfo)
            _ThemeInfo = value
        End Set
    End Property

#End Region ' Public Properties

End Class
End Namespace
