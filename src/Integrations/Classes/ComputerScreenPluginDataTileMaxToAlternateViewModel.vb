' Holds an abstract tile view model that never shows a maximized state of its own. Asking for
' Maximized instead raises MaximizeTile with MaxTileGuid, so a listener can maximize another tile.
' Normal and Minimized are stored, and the state view model that becomes active is moved to the
' tile's ObjectId. Tick forwards to the view model of the stored state. MaximizeTileEventArgs
' carries the target guid to the listener.
Imports System.Windows
Imports IxbeDor.Classes.Constants

Namespace Integrations.Classes
Public MustInherit Class ComputerScreenTileMaxToAlternateViewModel
    Inherits ViewModelBase
    Implements Interfaces.IComputerScreenPluginDataTileViewModel
    Implements Interfaces.IMaximizeTiles

    Public MustOverride ReadOnly Property Name As String Implements Interfaces.ITileViewModel.Name

    Public MustOverride ReadOnly Property Guid As Guid Implements Interfaces.ITileViewModel.Guid

    ''' <summary>
    ''' Identifies the tile to maximize in this tile's place; Guid.Empty suppresses the event in
    ''' OnTileMaximized.
    ''' </summary>
    Public MustOverride Property MaxTileGuid As Guid
    Public MustOverride Sub Initialize(objectHost As EvvaLin.Interfaces.IControlCenter6, computerId As Integer) Implements Interfaces.IComputerScreenPluginDataTileViewModel.Initialize

    Public MustOverride ReadOnly Property MinimizedViewModel As Interfaces.IDataTileStateViewModel Implements Interfaces.IDataTileViewModel.MinimizedViewModel

    Public MustOverride ReadOnly Property NormalViewModel As Interfaces.IDataTileStateViewModel Implements Interfaces.IDataTileViewModel.NormalViewModel

    Public MustOverride ReadOnly Property View As Interfaces.IDataTileView Implements Interfaces.IComputerScreenPluginDataTileViewModel.View

    ''' <summary>
    ''' Starts as Normal; the setter below never stores Maximized here.
    ''' </summary>
    Private _state As DataTileState = DataTileState.Normal

    Public Property State As DataTileState Implements Interfaces.IDataTileViewModel.State
        Get
            Return _state
        End Get
        Set(value As DataTileState)
            ' Maximized is intercepted: _state keeps its old value and no State change is
            ' notified, so a view bound to State stays in Normal or Minimized.
            If value = DataTileState.Maximized Then
                OnTileMaximized(MaxTileGuid)
            ElseIf SetProperty(_state, value, NameOf(State)) Then
                ' TryCast leaves this Nothing for a state view model that lacks the plugin
                ' interface, so such a view model is not retargeted.
                Dim stateViewModel As Interfaces.IComputerScreenPluginDataTileStateViewModel = Nothing
                If _state = DataTileState.Normal Then
                    stateViewModel = TryCast(NormalViewModel, Interfaces.IComputerScreenPluginDataTileStateViewModel)
                ElseIf _state = DataTileState.Minimized Then
                    stateViewModel = TryCast(MinimizedViewModel, Interfaces.IComputerScreenPluginDataTileStateViewModel)
                End If
                ' Comparing first skips ChangeContext when the state view model already shows the
                ' current object.
                If stateViewModel IsNot Nothing AndAlso stateViewModel.ObjectId <> ObjectId Then
                    stateViewModel.ChangeContext(ObjectId)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The State setter never calls this; it only calls the state view models' ChangeContext.
    ''' </summary>
    Public MustOverride Function ChangeContext(ComputerId As Integer) As Task Implements Interfaces.IComputerScreenPluginDataTileViewModel.ChangeContext

    Public Overridable ReadOnly Property Icon As Icons Implements Interfaces.IDataTileViewModel.Icon
        Get
            Return Icons.Icon_Application_Plugin
        End Get
    End Property

    Public Overridable ReadOnly Property Type As DataTileType Implements Interfaces.IDataTileViewModel.Type
        Get
            Return DataTileType.Plugin
        End Get
    End Property

    ''' <summary>
    ''' Fixed at False and not Overridable, unlike the other tile properties.
    ''' </summary>
    Public ReadOnly Property RefreshOnMaximized As Boolean Implements Interfaces.IComputerScreenPluginDataTileViewModel.RefreshOnMaximized
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property MaximizedViewModel As Interfaces.IDataTileStateViewModel Implements Interfaces.IDataTileViewModel.MaximizedViewModel
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Every tile starts accessible and visible; subclasses may override both properties.
    ''' </summary>
    Protected Sub New()
        IsAccessible = True
        IsVisible = True
    End Sub

    Public Overridable ReadOnly Property ObjectId As Integer Implements Interfaces.IDataTileViewModel.ObjectId
        Get
            Return _objectId
        End Get
    End Property
    ''' <summary>
    ''' Subclasses store the current object here (in Initialize and ChangeContext), so that State
    ''' moves the state view model that becomes active to it.
    ''' </summary>
    Protected _objectId As Integer

    Public Overridable ReadOnly Property Category As DataTileCategory Implements Interfaces.IDataTileViewModel.Category
        Get
            Return DataTileCategory.None
        End Get
    End Property

    Public Overridable Property IsAccessible As Boolean Implements Interfaces.ITileViewModel.IsAccessible
    Public Overridable Property IsVisible As Boolean Implements Interfaces.ITileViewModel.IsVisible

    ''' <summary>
    ''' A state view model that is Nothing or still loading is skipped, so a tick never reaches a
    ''' view model in the middle of a load.
    ''' </summary>
    Public Sub Tick() Implements Interfaces.IComputerScreenPluginDataTileViewModel.Tick
        Select Case State
            Case DataTileState.Normal
                If NormalViewModel IsNot Nothing AndAlso Not NormalViewModel.IsLoading Then
                    NormalViewModel.Tick()
                End If
            Case DataTileState.Maximized
                If MaximizedViewModel IsNot Nothing AndAlso Not MaximizedViewModel.IsLoading Then
                    MaximizedViewModel.Tick()
                End If
            Case DataTileState.Minimized
                If MinimizedViewModel IsNot Nothing AndAlso Not MinimizedViewModel.IsLoading Then
                    MinimizedViewModel.Tick()
                End If
        End Select
    End Sub

    Public Overridable Sub CheckAccessibility() Implements Interfaces.IDataTileViewModel.CheckAccessibility
        ' Stub implementation.
    End Sub

    ''' <summary>
    ''' Occurs when the Maximized State of the Tile needs to be set
    ''' </summary>
    Public Event MaximizeTile As EventHandler(Of MaximizeTileEventArgs) Implements Interfaces.IMaximizeTiles.MaximizeTile

    Protected Sub OnTileMaximized(guid As Guid)
        ' Comparing a Guid with Nothing compares it with Guid.Empty, so an unset MaxTileGuid
        ' raises no event.
        If guid <> Nothing Then
            RaiseEvent MaximizeTile(Me, New MaximizeTileEventArgs(guid))
        End If
    End Sub

    Public Overridable ReadOnly Property TileClickCommand As Input.ICommand Implements Interfaces.ITileViewModel.TileClickCommand
        Get
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' Carries the guid of the tile to maximize; the value is read-only once constructed.
''' </summary>
Public Class MaximizeTileEventArgs
    Inherits EventArgs

    Public ReadOnly Property TileGuid As Guid
        Get
            Return _tileGuid
        End Get
    End Property
    Private _tileGuid As Guid

    Public Sub New(TileGuid As Guid)
        _tileGuid = TileGuid
    End Sub
End Class
End Namespace
