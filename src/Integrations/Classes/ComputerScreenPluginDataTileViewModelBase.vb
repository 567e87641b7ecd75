' Provides an abstract plugin tile view model holding a name, a display state and an object id.
' Subclasses supply the three state view models, the view, and the Initialize and ChangeContext
' logic. Changing State stores the new value and moves the matching state view model to the tile's
' current ObjectId. Tick forwards to the view model for the current state unless it is loading.
' Unlike the alternate-maximize base, Maximized here is stored like any other state.
Imports System.Windows
Imports IxbeDor.Integrations.Interfaces
Imports IxbeDor.Classes.Constants


Namespace Integrations.Classes
Public MustInherit Class ComputerScreenPluginDataTileViewModelBase
    Inherits ViewModelBase
    Implements IComputerScreenPluginDataTileViewModel


#Region " Private Declarations "

    ''' <summary>
    ''' These backing fields have no change notification; setting IsAccessible or IsVisible does not
    ''' update a bound view.
    ''' </summary>
    Private _IsAccessible As Boolean
    Private _IsVisible As Boolean

#End Region ' Private Declarations


#Region " Protected Declarations "

    ''' <summary>
    ''' Kept for subclasses; Tick and the State setter both read the abstract properties.
    ''' </summary>
    Protected _maximizedViewModel As IDataTileStateViewModel
    Protected _minimizedViewModel As IDataTileStateViewModel
    Protected _normalViewModel As IDataTileStateViewModel

    ''' <summary>
    ''' Set from the constructor; Name returns it unless a subclass overrides Name.
    ''' </summary>
    Protected _name As String

    ''' <summary>
    ''' Subclasses must keep this current, because the State setter passes it to each state view
    ''' model that becomes active.
    ''' </summary>
    Protected _objectId As Integer

    ''' <summary>
    ''' Assigned Normal in the constructor, so a new tile always begins in the Normal state.
    ''' </summary>
    Private _state As DataTileState

#End Region ' Protected Declarations


#Region " Abstract Properties "

    Public MustOverride ReadOnly Property Guid As Guid Implements ITileViewModel.Guid

    Public MustOverride ReadOnly Property MaximizedViewModel As IDataTileStateViewModel _
        Implements IDataTileViewModel.MaximizedViewModel

    Public MustOverride ReadOnly Property MinimizedViewModel As IDataTileStateViewModel _
        Implements IDataTileViewModel.MinimizedViewModel

    Public MustOverride ReadOnly Property NormalViewModel As IDataTileStateViewModel _
        Implements IDataTileViewModel.NormalViewModel

    Public MustOverride ReadOnly Property View As IDataTileView _
        Implements IComputerScreenPluginDataTileViewModel.View

#End Region ' Abstract Properties


#Region " Abstract Methods "

    Public MustOverride Sub Initialize(objectHost As EvvaLin.Interfaces.IControlCenter6, computerId As Integer) Implements IComputerScreenPluginDataTileViewModel.Initialize
    Public MustOverride Function ChangeContext(ComputerId As Integer) As Task Implements IComputerScreenPluginDataTileViewModel.ChangeContext

#End Region ' Abstract Methods

#Region " Public Properties "

    ''' <summary>
    ''' IsAccessible and IsVisible are Overridable, so these calls run any subclass override before
    ''' the subclass constructor body has run.
    ''' </summary>
    Public Sub New(name As String)
        IsAccessible = True
        IsVisible = True
        _state = DataTileState.Normal
        _name = name
    End Sub


    Public Overridable ReadOnly Property Category As DataTileCategory Implements IDataTileViewModel.Category
        Get
            Return DataTileCategory.None
        End Get
    End Property

    Public Overridable ReadOnly Property Icon As Icons Implements IDataTileViewModel.Icon
        Get
            Return Icons.Icon_Application_Plugin
        End Get
    End Property

    Public Overridable Property IsAccessible As Boolean Implements ITileViewModel.IsAccessible
        Set(ByVal value As Boolean)
            _IsAccessible = value
        End Set
        Get
            Return _IsAccessible
        End Get
    End Property

    Public Overridable Property IsVisible As Boolean Implements ITileViewModel.IsVisible
        Set(ByVal value As Boolean)
            _IsVisible = value
        End Set
        Get
            Return _IsVisible
        End Get
    End Property

    Public Overridable ReadOnly Property Name As String Implements ITileViewModel.Name
        Get
            Return _name
        End Get
    End Property

    Public Overridable ReadOnly Property ObjectId As Integer Implements IDataTileViewModel.ObjectId
        Get
            Return _objectId
        End Get
    End Property

    Public Overridable ReadOnly Property RefreshOnMaximized As Boolean Implements IComputerScreenPluginDataTileViewModel.RefreshOnMaximized
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Every state, including Maximized, is stored and notified; the state view models are chosen
    ''' through the abstract properties and not the protected fields.
    ''' </summary>
    Public Property State As DataTileState Implements IDataTileViewModel.State
        Get
            Return _state
        End Get
        Set(value As DataTileState)
            ' Setting the same state again does nothing, so ChangeContext is not called and
            ' nothing is notified.
            If _state <> value Then
                SetProperty(_state, value, NameOf(State))
                Dim stateViewModel As IComputerScreenPluginDataTileStateViewModel = Nothing
                Select Case value
                    Case DataTileState.Maximized
                        stateViewModel = TryCast(MaximizedViewModel, IComputerScreenPluginDataTileStateViewModel)
                    Case DataTileState.Minimized
                        stateViewModel = TryCast(MinimizedViewModel, IComputerScreenPluginDataTileStateViewModel)
                    Case DataTileState.Normal
                        stateViewModel = TryCast(NormalViewModel, IComputerScreenPluginDataTileStateViewModel)
                End Select
                ' For example, with ObjectId 12, moving to Maximized while MaximizedViewModel
                ' shows 5 calls ChangeContext(12); if it already shows 12, nothing is called.
                If stateViewModel IsNot Nothing AndAlso stateViewModel.ObjectId <> ObjectId Then
                    stateViewModel.ChangeContext(ObjectId)
                End If
            End If
        End Set
    End Property

    Public Overridable ReadOnly Property TileClickCommand As Input.ICommand Implements ITileViewModel.TileClickCommand
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Not Overridable, so every subclass reports itself as a plugin tile.
    ''' </summary>
    Public ReadOnly Property Type As DataTileType Implements IDataTileViewModel.Type
        Get
            Return DataTileType.Plugin
        End Get
    End Property

#End Region ' Public Properties


#Region " Public Methods "

    ''' <summary>
    ''' A no-op by default, so IsAccessible keeps whatever value was last set.
    ''' </summary>
    Public Overridable Sub CheckAccessibility() Implements IDataTileViewModel.CheckAccessibility
    End Sub

    ''' <summary>
    ''' Overridable, unlike Tick in the alternate-maximize base. A state view model that is Nothing
    ''' or still loading is skipped, so ticks never overlap a load in progress.
    ''' </summary>
    Public Overridable Sub Tick() Implements IComputerScreenPluginDataTileViewModel.Tick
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

#End Region ' Public Methods

End Class
End Namespace
