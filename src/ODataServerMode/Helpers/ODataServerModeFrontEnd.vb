' Exposes an owner's OData query as a bindable server-mode list. Nearly every list, binding and
' server-mode call is handed to an inner IListServer that is built on first use. CatchUp compares
' cached copies of the owner's element type, query, key expression, default sorting, fixed filter
' and readiness with their current values. Any change drops the inner list and raises ListChanged
' so bound controls reread. Apply records the filter, sort, group and summary settings only after
' the inner list accepts them, so a rebuilt inner list gets them replayed on first access.
' Inner-list events are re-raised with this object as sender.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Helpers
Imports System.Collections
Imports System.Collections.Generic
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices

Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' Row editing through IBindingList is refused or reported as unavailable, and sorting is not
    ''' done here, while all row access goes through the Wrapper property.
    ''' </summary>
    Public Class ODataServerModeFrontEnd
        Implements IListServer, IListServerHints, IBindingList, ITypedList, IDXCloneable

        ''' <summary>
        ''' The source that CatchUp reads; the cached fields below are only copies of its values
        ''' from the last CatchUp.
        ''' </summary>
        Private ReadOnly Owner As IODataServerModeFrontEndOwner
        ''' <summary>
        ''' Handed unchanged to each runtime core and to every clone made by CreateDXClone.
        ''' </summary>
        Private Extender As ServerModeCoreExtender

        Public Sub New(ByVal owner As IODataServerModeFrontEndOwner, ByVal extender As ServerModeCoreExtender)
            Me.Owner = owner
            Me.Extender = extender
            ' The cached fields start as Nothing and False, so this first CatchUp copies the
            ' owner's settings. No outside handler can be attached yet, so the events it raises
            ' reach only an override of OnListChanged.
            Me.CatchUp()
        End Sub

        #Region "Wrapper"
        ''' <summary>
        ''' Cached owner readiness; CreateWrapper uses it to choose the runtime core or the
        ''' design-time wrapper.
        ''' </summary>
        Private _IsReadyForTakeOff As Boolean
        Private _KeyExpression As String
        Private _DefaultSorting As String
        Private _FixedFilterCriteria As CriteriaOperator
        Private _DataSource As IQueryable
        Private _Type As Type

        ''' <summary>
        ''' Settings from the last Apply call that returned normally. Before any Apply they are
        ''' Nothing and zero, and those values are what a fresh wrapper receives.
        ''' </summary>
        Private _Successful_FilterCriteria As CriteriaOperator
        Private _Successful_sortInfo As ICollection(Of ServerModeOrderDescriptor)
        Private _Successful_groupCount As Integer
        Private _Successful_summaryInfo As ICollection(Of ServerModeSummaryDescriptor)
        Private _Successful_totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)

        Private _Wrapper As IListServer
        Protected ReadOnly Property Wrapper() As IListServer
            Get
                ' After KillWrapper clears the field, the next access through this property builds
                ' and configures a new inner list.
                If _Wrapper Is Nothing Then
                    _Wrapper = CreateWrapper()
                    AddHandler _Wrapper.InconsistencyDetected, AddressOf _Wrapper_InconsistencyDetected
                    AddHandler _Wrapper.ExceptionThrown, AddressOf _Wrapper_ExceptionThrown
                    ' Replays the last accepted settings so a rebuilt inner list shows the same
                    ' filter, sort, grouping and summaries as the one it replaces.
                    _Wrapper.Apply(_Successful_FilterCriteria, _Successful_sortInfo, _Successful_groupCount, _Successful_summaryInfo, _Successful_totalSummaryInfo)
                End If
                Return _Wrapper
            End Get
        End Property

        ''' <summary>
        ''' Re-raises with Me as sender so subscribers see this front end rather than the inner
        ''' list.
        ''' </summary>
        Private Sub _Wrapper_InconsistencyDetected(ByVal sender As Object, ByVal e As ServerModeInconsistencyDetectedEventArgs)
            RaiseEvent InconsistencyDetected(Me, e)
        End Sub

        Private Sub _Wrapper_ExceptionThrown(ByVal sender As Object, ByVal e As ServerModeExceptionThrownEventArgs)
            RaiseEvent ExceptionThrown(Me, e)
        End Sub

        Private Function CreateWrapper() As IListServer
            ' For example, if the owner is not ready, the design-time wrapper is returned and no
            ' query is built; once CatchUp sees readiness turn True, the next access builds an
            ' ODataServerModeCore.
            If _IsReadyForTakeOff Then
                Return CreateRuntimeWrapper()
            Else
                Return New ODataServerModeDesignTimeWrapper()
            End If
        End Function

        ''' <summary>
        ''' Subclasses can override this to supply another core. DefaultSorting is set after
        ''' construction because the constructor does not take it.
        ''' </summary>
        Protected Overridable Function CreateRuntimeWrapper() As IListServer
            Dim runtimeWrapper = New ODataServerModeCore(_DataSource, _KeyExpression, _FixedFilterCriteria, Extender)
            runtimeWrapper.DefaultSorting = _DefaultSorting
            Return runtimeWrapper
        End Function

        ''' <summary>
        ''' Only clears the reference; the rebuild happens on the next Wrapper access.
        ''' </summary>
        Protected Sub KillWrapper()
            _Wrapper = Nothing
        End Sub

        Public Sub CatchUp()
            Dim recreateWrapper As Boolean = False
            Dim resetList As Boolean = False
            Dim recreateList As Boolean = False
            ' A missing element type falls back to Object, so GetItemProperties then describes
            ' Object and not the row type.
            Dim elementType As Type = If(Owner.ElementType, GetType(Object))
            ' A changed type needs new property descriptors, but on its own it does not rebuild
            ' the wrapper.
            If _Type <> elementType Then
                _Type = elementType
                resetList = True
            End If
            ' Compared by reference, so any new query object causes a rebuild, even one equal in
            ' content.
            If _DataSource IsNot Owner.Query Then
                _DataSource = Owner.Query
                recreateWrapper = True
            End If
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not rebuild.
            If _KeyExpression <> Owner.KeyExpression Then
                _KeyExpression = Owner.KeyExpression
                recreateWrapper = True
            End If

            If _DefaultSorting <> Owner.DefaultSorting Then
                _DefaultSorting = Owner.DefaultSorting
                recreateWrapper = True
            End If

            ' Compared by reference: a new instance with the same content still rebuilds, while
            ' changes made inside the same instance are not noticed here.
            If Not Object.ReferenceEquals(_FixedFilterCriteria, Owner.FixedFilterCriteria) Then
                _FixedFilterCriteria = Owner.FixedFilterCriteria
                recreateWrapper = True
            End If

            ' A readiness change swaps between the design-time and runtime wrappers, and the rows
            ' are reread as after any other rebuild.
            If _IsReadyForTakeOff <> Owner.IsReadyForTakeOff() Then
                _IsReadyForTakeOff = Owner.IsReadyForTakeOff()
                recreateList = True
            End If
            ' The wrapper is cleared before the events are raised, so handlers that read rows
            ' during ListChanged get a new inner list built from the updated fields.
            If recreateWrapper OrElse recreateList Then
                KillWrapper()
            End If
            ' PropertyDescriptorChanged goes out before Reset, so bound controls rebuild their
            ' columns from the new type before rereading rows. If both the type and the query
            ' change, both events are raised, in that order.
            If resetList Then
                OnListChanged(New ListChangedEventArgs(ListChangedType.PropertyDescriptorChanged, -1))
            End If
            If recreateWrapper OrElse recreateList Then
                OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
            End If
        End Sub

        ''' <summary>
        ''' Overridable, so subclasses see every ListChanged raised by CatchUp and Refresh.
        ''' </summary>
        Protected Overridable Sub OnListChanged(ByVal e As ListChangedEventArgs)
            RaiseEvent ListChanged(Me, e)
        End Sub
        #End Region

        #Region "DXClone"
        Private Function IDXCloneable_DXClone() As Object Implements IDXCloneable.DXClone
            Return DXClone()
        End Function

        ''' <summary>
        ''' The constructor's CatchUp first fills the clone from the owner, and these assignments
        ''' then overwrite that with this instance's cached state. _FixedFilterCriteria keeps the
        ''' owner's current value, and the setting collections are shared by reference.
        ''' </summary>
        Protected Overridable Function DXClone() As ODataServerModeFrontEnd
            Dim serverModeFrontEnd = CreateDXClone()
            serverModeFrontEnd._Type = _Type
            serverModeFrontEnd._KeyExpression = _KeyExpression
            serverModeFrontEnd._DataSource = _DataSource
            serverModeFrontEnd._IsReadyForTakeOff = _IsReadyForTakeOff
            serverModeFrontEnd._DefaultSorting = _DefaultSorting
            serverModeFrontEnd._Successful_FilterCriteria = _Successful_FilterCriteria
            serverModeFrontEnd._Successful_sortInfo = _Successful_sortInfo
            serverModeFrontEnd._Successful_groupCount = _Successful_groupCount
            serverModeFrontEnd._Successful_summaryInfo = _Successful_summaryInfo
            serverModeFrontEnd._Successful_totalSummaryInfo = _Successful_totalSummaryInfo
            Return serverModeFrontEnd
        End Function

        ''' <summary>
        ''' Subclasses override this so DXClone returns their own type; the clone shares Owner and
        ''' Extender.
        ''' </summary>
        Protected Overridable Function CreateDXClone() As ODataServerModeFrontEnd
            Return New ODataServerModeFrontEnd(Owner, Extender)
        End Function
        #End Region

        #Region "ITypedList"
        ''' <summary>
        ''' Uses the cached element type, so the columns follow the last CatchUp and do not depend
        ''' on the inner list.
        ''' </summary>
        Public Function GetItemProperties(ByVal listAccessors() As PropertyDescriptor) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
            Return ListBindingHelper.GetListItemProperties(_Type, listAccessors)
        End Function

        Public Function GetListName(ByVal listAccessors() As PropertyDescriptor) As String Implements ITypedList.GetListName
            Return ListBindingHelper.GetListName(_Type, listAccessors)
        End Function
        #End Region
        #Region "IBindingList"
        Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
        End Sub

        ''' <summary>
        ''' Outside readiness this returns a plain Object for designers. Once ready, adding rows is
        ''' rejected.
        ''' </summary>
        Public Function AddNew() As Object Implements IBindingList.AddNew
            If _IsReadyForTakeOff Then
                Throw New NotSupportedException()
            End If
            Return New Object()
        End Function

        ''' <summary>
        ''' AllowEdit, AllowNew and AllowRemove are fixed False whatever the inner list reports in
        ''' IsReadOnly.
        ''' </summary>
        Public ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Sorting reaches the inner list only through the sortInfo argument of Apply.
        ''' </summary>
        Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
            Throw New NotSupportedException()
        End Sub

        Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
            Throw New NotSupportedException()
        End Function

        Public ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
            Get
                Return False
            End Get
        End Property

        Public Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged

        Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
        End Sub

        Public Sub RemoveSort() Implements IBindingList.RemoveSort
        End Sub

        Public ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        ''' <summary>
        ''' True because CatchUp and Refresh raise ListChanged when the data or the shape changes.
        ''' </summary>
        Public ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
            Get
                Return False
            End Get
        End Property
        #End Region
        #Region "IList"
        ''' <summary>
        ''' Like the other IList members, this forwards to the inner list, which may be built by
        ''' this call; the result depends on the wrapper currently in use.
        ''' </summary>
        Public Function Add(ByVal value As Object) As Integer Implements IList.Add
            Return Wrapper.Add(value)
        End Function

        Public Sub Clear() Implements IList.Clear
            Wrapper.Clear()
        End Sub

        Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
            Return Wrapper.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
            Return Wrapper.IndexOf(value)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
            Wrapper.Insert(index, value)
        End Sub

        ''' <summary>
        ''' Reports the inner list's answer, not a fixed value like the AllowNew and AllowEdit
        ''' properties.
        ''' </summary>
        Public ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
            Get
                Return Wrapper.IsFixedSize
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
            Get
                Return Wrapper.IsReadOnly
            End Get
        End Property

        Public Sub Remove(ByVal value As Object) Implements IList.Remove
            Wrapper.Remove(value)
        End Sub

        Public Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
            Wrapper.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Reading an index may make the inner list fetch rows; writes are passed on as they are.
        ''' </summary>
        Public Property Item(ByVal index As Integer) As Object Implements IList.Item
            Get
                Return Wrapper.Item(index)
            End Get
            Set(ByVal value As Object)
                Wrapper.Item(index) = value
            End Set
        End Property
        #End Region
        #Region "ICollection"
        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            Wrapper.CopyTo(array, index)
        End Sub

        ''' <summary>
        ''' The first Count after a rebuild creates the inner list and replays the saved settings
        ''' before the count is returned.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements ICollection.Count
            Get
                Return Wrapper.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns this object, while IsSynchronized reports False, so callers must do their own
        ''' locking.
        ''' </summary>
        Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property
        #End Region

        #Region "IEnumerable"
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Wrapper.GetEnumerator()
        End Function
        #End Region
        #Region "IListServerHints"
        ''' <summary>
        ''' Hints are forwarded only when the inner list implements IListServerHints; otherwise they
        ''' are dropped without error.
        ''' </summary>
        Private Sub IListServerHints_HintGridIsPaged(ByVal pageSize As Integer) Implements IListServerHints.HintGridIsPaged
            Dim listServerHints As IListServerHints = TryCast(Wrapper, IListServerHints)
            If listServerHints IsNot Nothing Then
                listServerHints.HintGridIsPaged(pageSize)
            End If
        End Sub

        Private Sub IListServerHints_HintMaxVisibleRowsInGrid(ByVal rowsInGrid As Integer) Implements IListServerHints.HintMaxVisibleRowsInGrid
            Dim listServerHints As IListServerHints = TryCast(Wrapper, IListServerHints)
            If listServerHints IsNot Nothing Then
                listServerHints.HintMaxVisibleRowsInGrid(rowsInGrid)
            End If
        End Sub
        #End Region

        #Region "IListServer"
        ''' <summary>
        ''' The inner list applies the settings first and they are recorded only afterwards. If
        ''' Wrapper.Apply throws, the previous settings stay saved, and those are replayed after a
        ''' rebuild.
        ''' </summary>
        Public Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)) Implements IListServer.Apply
            Wrapper.Apply(filterCriteria, sortInfo, groupCount, groupSummaryInfo, totalSummaryInfo)
            _Successful_FilterCriteria = filterCriteria
            _Successful_sortInfo = sortInfo
            _Successful_groupCount = groupCount
            _Successful_summaryInfo = groupSummaryInfo
            _Successful_totalSummaryInfo = totalSummaryInfo
        End Sub

        Public Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs) Implements IListServer.ExceptionThrown

        Public Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs) Implements IListServer.InconsistencyDetected

        ''' <summary>
        ''' Forwarded; the start index and search direction are read in the inner list's current row
        ''' order.
        ''' </summary>
        Public Function FindIncremental(ByVal expression As CriteriaOperator, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean, ByVal ignoreStartRow As Boolean, ByVal allowLoop As Boolean) As Integer Implements IListServer.FindIncremental
            Return Wrapper.FindIncremental(expression, value, startIndex, searchUp, ignoreStartRow, allowLoop)
        End Function

        Public Function LocateByValue(ByVal expression As CriteriaOperator, ByVal value As Object, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer Implements IListServer.LocateByValue
            Return Wrapper.LocateByValue(expression, value, startIndex, searchUp)
        End Function

        Public Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo) Implements IListServer.GetGroupInfo
            Return Wrapper.GetGroupInfo(parentGroup)
        End Function

        ''' <summary>
        ''' Row keys come from the inner list, which uses the key expression from the last CatchUp
        ''' that built it.
        ''' </summary>
        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements IListServer.GetRowIndexByKey
            Return Wrapper.GetRowIndexByKey(key)
        End Function

        Public Function GetRowKey(ByVal index As Integer) As Object Implements IListServer.GetRowKey
            Return Wrapper.GetRowKey(index)
        End Function

        Public Function GetTotalSummary() As List(Of Object) Implements IListServer.GetTotalSummary
            Return Wrapper.GetTotalSummary()
        End Function

        Public Function GetUniqueColumnValues(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean) As Object() Implements IListServer.GetUniqueColumnValues
            Return Wrapper.GetUniqueColumnValues(expression, maxCount, includeFilteredOut)
        End Function

        ''' <summary>
        ''' Overridable, so subclasses can replace how the full filtered and sorted row list is
        ''' fetched.
        ''' </summary>
        Public Overridable Function GetAllFilteredAndSortedRows() As IList Implements IListServer.GetAllFilteredAndSortedRows
            Return Wrapper.GetAllFilteredAndSortedRows()
        End Function

        ''' <summary>
        ''' Forwarded with the caller's cancellation token; the returned Boolean is the inner list's
        ''' result.
        ''' </summary>
        Public Overridable Function PrefetchRows(ByVal groupsToPrefetch() As ListSourceGroupInfo, ByVal cancellationToken As CancellationToken) As Boolean Implements IListServer.PrefetchRows
            Return Wrapper.PrefetchRows(groupsToPrefetch, cancellationToken)
        End Function

        ''' <summary>
        ''' Unlike CatchUp, this keeps the same inner list and refreshes it, then raises Reset so
        ''' bound controls reread the rows.
        ''' </summary>
        Public Sub Refresh() Implements IListServer.Refresh
            Wrapper.Refresh()
            OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
        End Sub
        #End Region
    End Class
End Namespace
