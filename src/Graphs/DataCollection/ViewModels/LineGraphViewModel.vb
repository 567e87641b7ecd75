' Chooses which state view a line graph shows for the current selection, and loads the selected
' item's data points for the chosen time period. A new DataHolders collection, a change inside it,
' or a new SelectedTimeScale calls UpdateViewModelState. That method awaits GetStateAsync, which
' classifies the selection, and publishes the result to StateViewModel only if no later refresh
' has begun. While Shown is not Visible, collection changes only set a dirty flag, and
' OnShownChanged runs the deferred refresh once the graph becomes visible. Shared state view model
' instances are found through a read-only dictionary keyed by GraphState, and the shared
' constructor pairs each state view model type with a view type.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports DevExpress.Mvvm
Imports EvvaLin.Interfaces
Imports IxbeDor.Graphs.DataCollection.Models
Imports IxbeDor.Graphs.DataCollection.StateViewModels
Imports IxbeDor.Graphs.DataCollection.Views
Imports IxbeDor.Graphs.Shared.StateViewModels
Imports IxbeDor.Graphs.Shared.Views
Imports IxbeDor.Services.ViewFinder.Classes
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Graphs.DataCollection.ViewModels
Public Class LineGraphViewModel
    Inherits ViewModelBase : Implements IDisposable

#Region "State Management"
#Region "GraphState Enumeration"
    ''' <summary>
    ''' Enumerates the possible state views represented by this graph
    ''' Null tells the graph nothing is selected
    ''' Invalid tells the graph a bad selection has been made
    ''' HasData tells the graph the selected item has data collected
    ''' Installing tells the graph the selected item is installing a monitoring point
    ''' MultiSelect tells the graph more than one item is selected
    ''' NoDataCollected tells the graph the selected item has had no data collected
    ''' NotDataCollecting tells the graph the selected item is not collecting data
    ''' </summary>
    ''' <remarks>
    ''' StateLookup uses the enum as dictionary key
    ''' </remarks>
    Private Enum GraphState
        [Null]
        Invalid
        HasData
        Installing
        MultiSelect
        NoDataCollected
        NotDataCollecting
    End Enum
#End Region

    ''' <summary>
    ''' Shared by every instance; while it is Nothing, exceptions caught in GetStateAsync are not
    ''' logged anywhere.
    ''' </summary>
    Friend Shared _logger As ILogger

#Region "StateGroup Controls Shown"
    ''' <summary>
    ''' Set when the collection changes while the graph is hidden, and consumed by OnShownChanged
    ''' when the graph becomes visible again.
    ''' </summary>
    Private _dirty As Boolean = False

    ''' <summary>
    ''' The sender is the collection that raised the event, and it is passed on as the selection to
    ''' classify.
    ''' </summary>
    Private Async Sub OnDataHoldersCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        If Shown <> Visibility.Visible Then _dirty = True : Return
        Await UpdateViewModelState(sender)
    End Sub

    ''' <summary>
    ''' Subscribed to this object's own PropertyChanged in the constructor, so it sees every
    ''' property change and must filter for Shown.
    ''' </summary>
    Private Async Sub OnShownChanged(sender As Object, e As PropertyChangedEventArgs)
        If e.PropertyName <> "Shown" Then Return
        If Shown <> Visibility.Visible Then Return
        If Not _dirty Then Return
        ' Cleared before the refresh starts, so a change missed while it runs marks it again. A
        ' change that arrives while the graph is visible refreshes directly and needs no flag.
        _dirty = False
        ' Refreshes from the current DataHolders rather than from the sender of the missed event,
        ' which may since have been replaced.
        Await UpdateViewModelState(DataHolders)
    End Sub

    Private _shown As Visibility
    Public Property Shown As Visibility
        Get
            Return _shown
        End Get
        Set(value As Visibility)
            ' SetProperty raises PropertyChanged only when the value differs, and that event is
            ' what lets OnShownChanged run the deferred refresh.
            SetProperty(_shown, value, "Shown")
        End Set
    End Property
#End Region

#Region "StateViewModelProvider"
    Private Shared _nullStateViewModel As NullStateViewModel = New NullStateViewModel()
    Private Shared _invalidStateViewModel As InvalidSelectionStateViewModel = New InvalidSelectionStateViewModel()
    Private Shared _hasDataStateViewModel As HasDataStateViewModel = New HasDataStateViewModel()
    Private Shared _installingStateViewModel As InstallingStateViewModel = New InstallingStateViewModel()
    Private Shared _multiMonitorStateViewModel As MultiMonitorStateViewModel = New MultiMonitorStateViewModel()
    Private Shared _noDataCollectedStateViewModel As NoDataCollectedStateViewModel = New NoDataCollectedStateViewModel()
    Private Shared _notDataCollectingStateViewModel As NotDataCollectingStateViewModel = New NotDataCollectingStateViewModel()

    ''' <summary>
    ''' Shared field initialisers run in declaration order, so the instance fields above are
    ''' assigned before these properties read them; if this field were moved above them, every value
    ''' would be Nothing. Values are typed Object so that unrelated state view model classes can
    ''' share one dictionary.
    ''' </summary>
    Private Shared _stateLookup As ReadOnlyDictionary(Of GraphState, Object) = New ReadOnlyDictionary(Of GraphState, Object)(New Dictionary(Of GraphState, Object)() From {
                {GraphState.[Null], NullStateViewModel},
                {GraphState.Invalid, InvalidStateViewModel},
                {GraphState.HasData, HasDataStateViewModel},
                {GraphState.Installing, InstallingStateViewModel},
                {GraphState.MultiSelect, MultiMonitorStateViewModel},
                {GraphState.NoDataCollected, NoDataCollectedStateViewModel},
                {GraphState.NotDataCollecting, NotDataCollectingStateViewModel}
        })

    Private Shared ReadOnly Property HasDataStateViewModel As HasDataStateViewModel
        Get
            Return _hasDataStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property InstallingStateViewModel As InstallingStateViewModel
        Get
            Return _installingStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property InvalidStateViewModel As InvalidSelectionStateViewModel
        Get
            Return _invalidStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property MultiMonitorStateViewModel As MultiMonitorStateViewModel
        Get
            Return _multiMonitorStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property NoDataCollectedStateViewModel As NoDataCollectedStateViewModel
        Get
            Return _noDataCollectedStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property NotDataCollectingStateViewModel As NotDataCollectingStateViewModel
        Get
            Return _notDataCollectingStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property NullStateViewModel As NullStateViewModel
        Get
            Return _nullStateViewModel
        End Get
    End Property

    Private Shared ReadOnly Property StateLookup As IReadOnlyDictionary(Of GraphState, Object)
        Get
            Return _stateLookup
        End Get
    End Property
#End Region

#Region "StateViewModel Provider Access"
    ''' <summary>
    ''' Starts as a separate NullStateViewModel instance rather than the shared one held in
    ''' StateLookup.
    ''' </summary>
    Private _stateViewModel As Object = New NullStateViewModel()
    Public Property StateViewModel As Object
        Get
            Return _stateViewModel
        End Get
        Set(value As Object)
            SetProperty(_stateViewModel, value, "StateViewModel")
        End Set
    End Property
#End Region

#Region "Type Based State View Factory"
    Private Shared _stateViewFinder As IViewFinder(Of Type)
    Public Shared ReadOnly Property StateViewFinder As IViewFinder(Of Type)
        Get
            Return _stateViewFinder
        End Get
    End Property

    ''' <summary>
    ''' Builds the finder through TypeViewFinderFactory and registers one view type for each of the
    ''' seven state view model types used by this class.
    ''' </summary>
    Shared Sub New()
        Dim factory As TypeViewFinderFactory = New TypeViewFinderFactory()
        _stateViewFinder = factory.Create()
        StateViewFinder.Register(Of NullStateView)(GetType(NullStateViewModel))
        StateViewFinder.Register(Of InvalidSelectionStateView)(GetType(InvalidSelectionStateViewModel))
        StateViewFinder.Register(Of HasDataStateView)(GetType(HasDataStateViewModel))
        StateViewFinder.Register(Of InstallingStateView)(GetType(InstallingStateViewModel))
        StateViewFinder.Register(Of MultiMonitorStateView)(GetType(MultiMonitorStateViewModel))
        StateViewFinder.Register(Of NoDataCollectedStateView)(GetType(NoDataCollectedStateViewModel))
        StateViewFinder.Register(Of NotDataCollectingStateView)(GetType(NotDataCollectingStateViewModel))
    End Sub
#End Region
#End Region

#Region "TimeScale Management"

    Public ReadOnly Property TimeScaleList As IEnumerable(Of IDataCollectionPoint.Period)
        Get
            ' Rebuilt on every read and lists every Period value in declaration order.
            Return [Enum].GetValues(GetType(IDataCollectionPoint.Period)).Cast(Of IDataCollectionPoint.Period)()
        End Get
    End Property

    Private _selectedTimeScale As IDataCollectionPoint.Period = IDataCollectionPoint.Period.Today
    Public Property SelectedTimeScale As IDataCollectionPoint.Period
        Get
            Return _selectedTimeScale
        End Get
        Set(value As IDataCollectionPoint.Period)

            ' SetProperty returns True only on an actual change, so selecting the same period
            ' again does not refetch. The refresh is not awaited and runs even while the graph is
            ' hidden.
            If SetProperty(_selectedTimeScale, value, "SelectedTimeScale") Then

                UpdateViewModelState(DataHolders)

            End If
        End Set
    End Property

    ''' <summary>
    ''' Becomes True only once a single holder that is collecting and not installing has reached the
    ''' fetch, whether or not any points came back.
    ''' </summary>
    Private _isTimeScaleListApplicable As Boolean = False
    Public Property IsTimeScaleListApplicable As Boolean
        Get
            Return _isTimeScaleListApplicable
        End Get
        Private Set(value As Boolean)
            SetProperty(_isTimeScaleListApplicable, value, "IsTimeScaleListApplicable")
        End Set
    End Property
#End Region

#Region "Loading Management"

    ''' <summary>
    ''' Counts GetStateAsync calls in progress, so overlapping refreshes keep IsLoading on until the
    ''' last one ends.
    ''' </summary>
    Private _isLoadingCount As Integer = 0

    Private _isLoading As Boolean = False
    Public Property IsLoading As Boolean
        Get
            Return _isLoading
        End Get
        Private Set
            SetProperty(_isLoading, Value, "IsLoading")
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Begins as an empty collection, which the constructor subscribes to.
    ''' </summary>
    Private _dataHolders As INotifyCollectionChanged = New ObservableCollection(Of IDataCollectionPointHolder)()

    Public Property DataHolders As INotifyCollectionChanged
        Get

            Return _dataHolders

        End Get
        Set(value As INotifyCollectionChanged)

            ' The handler is detached from the old collection first, so changes to a replaced
            ' collection no longer trigger refreshes.
            If _dataHolders IsNot Nothing Then
                RemoveHandler _dataHolders.CollectionChanged, AddressOf OnDataHoldersCollectionChanged
            End If

            ' Refreshes only when the reference actually changed and the new value is not Nothing.
            ' Setting Nothing, as Dispose does, leaves StateViewModel as it was.
            If SetProperty(_dataHolders, value, "DataHolders") AndAlso value IsNot Nothing Then

                UpdateViewModelState(value)

            End If

            ' Re-attaching here also covers the case where SetProperty saw the same instance,
            ' because the handler was removed above; the handler is therefore never attached
            ' twice.
            If _dataHolders IsNot Nothing Then
                AddHandler _dataHolders.CollectionChanged, AddressOf OnDataHoldersCollectionChanged
            End If

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        AddHandler _dataHolders.CollectionChanged, AddressOf OnDataHoldersCollectionChanged
        AddHandler PropertyChanged, AddressOf OnShownChanged
    End Sub

    ''' <summary>
    ''' Writes the message and then every message down the InnerException chain at Error level,
    ''' followed by the outer stack trace at Debug level. For example, an exception with two nested
    ''' inner exceptions produces four Error lines.
    ''' </summary>
    Private Sub LogFullException(logger As ILogger, message As String, ex As Exception)
        logger.[Error](message)
        logger.[Error](ex.Message)
        Dim innerEx As Exception = ex.InnerException

        Do While innerEx IsNot Nothing
            logger.[Error](innerEx.Message)
            innerEx = innerEx.InnerException
        Loop

        logger.Debug(ex.StackTrace.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Going through the property setter detaches the collection handler.
        DataHolders = Nothing
        StateViewModel = Nothing
    End Sub


#Region "State Management"


    ''' <summary>
    ''' Counts the refreshes begun, so a fetch that ends after a later one has begun is dropped.
    ''' </summary>
    Private _updateCount As Integer = 0

    ''' <summary>
    ''' Each call takes a ticket number. For example, if refresh A takes 1 and refresh B takes 2
    ''' before A's fetch returns, then A finds 1 ≠ 2 and discards its result. A Nothing selection
    ''' sets Invalid at once, without this check.
    ''' </summary>
    Private Async Function UpdateViewModelState(selection As Object) As Task
        Dim update = Interlocked.Increment(_updateCount)
        If selection Is Nothing Then
            StateViewModel = StateLookup(GraphState.Invalid)
        Else
            Dim state = Await GetStateAsync(selection)
            If update = _updateCount Then StateViewModel = state
        End If
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: not an enumerable gives Invalid, empty gives Null, a first item
    ''' that is not a holder gives Invalid, more than one item gives MultiSelect, not collecting
    ''' gives NotDataCollecting, installing gives Installing. Otherwise the points are fetched. The
    ''' Null path leaves IsTimeScaleListApplicable unchanged.
    ''' </summary>
    Private Async Function GetStateAsync(selection As Object) As Task(Of Object)
        Try
            Interlocked.Increment(_isLoadingCount)

            ' Because IEnumerable(Of T) is covariant, a collection of any reference type, such as
            ' the default ObservableCollection of holders, passes this test.
            If selection IsNot Nothing AndAlso Not TypeOf selection Is IEnumerable(Of Object) Then

                IsTimeScaleListApplicable = False

                Return StateLookup(GraphState.Invalid)

            End If

            Dim unfilteredDataCollectables As IEnumerable(Of Object) = DirectCast(selection, IEnumerable(Of Object))
            If unfilteredDataCollectables Is Nothing OrElse unfilteredDataCollectables.Count = 0 Then

                Return StateLookup(GraphState.Null)

            End If

            ' Only the first item's type is checked.
            If Not TypeOf unfilteredDataCollectables.First Is IDataCollectionPointHolder Then

                IsTimeScaleListApplicable = False

                Return StateLookup(GraphState.Invalid)

            End If

            If unfilteredDataCollectables.Count > 1 Then
                IsTimeScaleListApplicable = False

                Return StateLookup(GraphState.MultiSelect)

            End If

            Dim dataHolder As IDataCollectionPointHolder = Nothing
            dataHolder = DirectCast(unfilteredDataCollectables.First, IDataCollectionPointHolder)

            If Not dataHolder.IsCollectingData Then

                IsTimeScaleListApplicable = False

                Return StateLookup(GraphState.NotDataCollecting)

            End If

            If dataHolder.IsInstalling Then

                IsTimeScaleListApplicable = False

                Return StateLookup(GraphState.Installing)

            End If

            Dim points As IEnumerable(Of IDataCollectionPoint) = Nothing

            IsLoading = True

            Try

                ' A cancelled fetch is swallowed, so points stays Nothing and the result falls
                ' through to NoDataCollected.
                points = Await dataHolder.GetDataCollectionPointsAsync(SelectedTimeScale)

            Catch ex As TaskCanceledException
            End Try

            If points IsNot Nothing AndAlso points.Count > 0 Then

                IsTimeScaleListApplicable = True

                ' A new instance is built on each fetch instead of the shared lookup entry, so
                ' each result carries its own holder and its own copy of the points.
                Return New HasDataStateViewModel() With {
                    .DataHolder = dataHolder,
                    .DataPoints = New ObservableCollection(Of IDataCollectionPoint)(points)
                }

            ElseIf points Is Nothing OrElse points.Count <= 0 Then

                IsTimeScaleListApplicable = True

                Return StateLookup(GraphState.NoDataCollected)

            End If

        Catch ex As Exception

            ' Any other exception is logged here. Execution then leaves the Try and returns
            ' Invalid below.
            If (_logger IsNot Nothing) Then
                LogFullException(_logger, "Exception occured while changing data collection line graph state", ex)
            End If

        Finally
            ' Finally runs on every return path, including the early ones, so the counter is
            ' decremented once for each increment.
            Interlocked.Decrement(_isLoadingCount)
            If _isLoadingCount = 0 Then
                IsLoading = False
            End If
        End Try

        ' Reached only after an exception was caught, because every other path returns inside the
        ' Try.
        IsTimeScaleListApplicable = False

        Return StateLookup(GraphState.Invalid)
    End Function

#End Region

End Class
End Namespace
