' Grid view model that puts off loading rows until it is both active and has a target item. Update
' receives a new target: while active it reloads at once, otherwise it only refreshes the item
' count and clears IsLoaded. Switching IsActive from false to true then runs RefreshCommand if a
' target exists and rows are not loaded. RefreshAction fetches rows with GetItems, swaps in a new
' item collection, rewires its change handler and publishes the new count.
Imports System.Windows.Input
Imports IxbeDor.Classes
Imports IxbeDor.Controls.GridControl.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.GridControl.Classes
    Public Class VolatileGridControlViewModel(Of T)
        Inherits GridControlViewModel(Of T)
        Implements IVolatileGridControlViewModel(Of T)

        ''' <summary>
        ''' Changing this through Target raises TargetUpdated.
        ''' </summary>
        Private _target As IManagedItem
        Private _isActive As Boolean
        Private _IsLoaded As Boolean
        ''' <summary>
        ''' Bound to RefreshAction; RefreshCommand hands out this same instance every time.
        ''' </summary>
        Private _refreshCommand As ICommand = New RelayCommand(AddressOf RefreshAction, Nothing, Nothing, False, Nothing)

        Public Sub New(guid As Guid, Optional columns As IEnumerable(Of GridColumn) = Nothing, Optional columnMenuItems As Enums.ColumnMenuItem = Enums.ColumnMenuItem.ColumnChooser Or Enums.ColumnMenuItem.FilterEditor, Optional allowMultiSelect As Boolean = True, Optional isSearchCollapsable As Boolean = True, Optional infiniteScrolling As Boolean = False)
            MyBase.New(guid, columns, columnMenuItems, allowMultiSelect, Nothing, isSearchCollapsable, infiniteScrolling)
        End Sub

        Protected Property Target As IManagedItem
            Get
                Return _target
            End Get
            Set(ByVal value As IManagedItem)
                ' Reference comparison, so assigning the current target again raises no
                ' TargetUpdated.
                If value Is _target Then Return
                _target = value
                RaiseEvent TargetUpdated()
            End Set
        End Property

        Public Overridable Property IsActive As Boolean Implements IActiveState.IsActive
            Get
                Return _isActive
            End Get
            Set(ByVal value As Boolean)
                ' Work is done only on a false-to-true transition; setting True while already
                ' active, or any set to False, just stores the value.
                If _isActive = False Then
                    If value = True Then
                        For Each headerItem In HeaderItems
                            ' Each header item gets the current Selection as its command parameter
                            ' at the moment of activation.
                            headerItem.CommandParameter = Selection
                        Next

                        If Target IsNot Nothing Then

                            ' Skips the reload when rows are already loaded for this target;
                            ' Update clears IsLoaded when the target changes while inactive, which
                            ' makes the next activation reload.
                            If IsLoaded = False Then

                                RefreshCommand.Execute(Nothing)
                            End If
                        End If
                    End If
                End If

                _isActive = value
            End Set
        End Property

        Public Property IsLoaded As Boolean Implements IVolatileGridControlViewModel.IsLoaded
            Get
                Return _IsLoaded
            End Get
            Set(value As Boolean)
                _IsLoaded = value
            End Set
        End Property


        Public Overrides ReadOnly Property RefreshCommand As ICommand
            Get
                Return _refreshCommand
            End Get
        End Property

        Public Event TargetUpdated() Implements IVolatileGridControlViewModel.TargetUpdated

        ''' <summary>
        ''' Async Sub, so callers cannot await it. Data that is not an IManagedItem, or is the
        ''' current target, is ignored.
        ''' </summary>
        Public Overridable Async Sub Update(data As Object) Implements IUpdateReceiver.Update
            Dim newValue = TryCast(data, IManagedItem)
            If newValue Is Nothing Then Return
            If newValue Is Target Then Return
            Target = newValue
            If IsActive Then
                RefreshCommand.Execute(Nothing)
            Else
                ' The default GetCount returns TotalItemCount unchanged; overrides can supply a
                ' count for the new target without loading its rows.
                TotalItemCount = Await GetCount()
                IsLoaded = False
            End If
        End Sub

        Public Overridable Async Function GetCount() As Task(Of Integer) Implements IVolatileGridControlViewModel.GetCount
            Return Await Task.FromResult(TotalItemCount)
        End Function
        ''' <summary>
        ''' IsLoaded is set before the await, so an activation arriving while rows are still being
        ''' fetched does not start a second load.
        ''' </summary>
        Private Async Sub RefreshAction(param As Object)
            IsLoaded = True
            IsLoading = True
            Try
                Dim rows = Await GetItems()
                ' The handler is detached from the old collection before replacement so it stops
                ' reporting changes, then attached to the new one.
                RemoveHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
                _items = New BindableCollection(Of T)(rows)
                AddHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
                TotalItemCount = _items.Count
            Catch ex As Exception
                ' The rows are marked not loaded again, so the next activation retries.
                IsLoaded = False
                Logger.Instance?.LogException(ex, $"GRID={Guid}")
            Finally
                IsLoading = False
            End Try

            ' Raised after the Finally block, on both success and failure.
            NotifyPropertyChanged("Items")
        End Sub


    End Class
End Namespace
