' Stand-in for DevExpress.Data.Helpers (the DevExpress data library), which is not served: the
' server-mode core and cache bases the library derives from, with the members it overrides and
' reads, kept plain. The core serves its rows as one list of all filtered and sorted rows; it
' pages, groups and caches nothing.
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.Data.Filtering

Namespace DevExpress.Data.Helpers
    Public Interface IDXCloneable
        Function DXClone() As Object
    End Interface

    ''' <summary>
    ''' Settings shared by a server-mode core and its clones.
    ''' </summary>
    Partial Public Class ServerModeCoreExtender
    End Class

    Partial Public MustInherit Class ServerModeCore
        Implements IListServer, IListServerHints, IDXCloneable

        Private _rows As IList

        Protected Sub New(ByVal keysCriteria As CriteriaOperator(), ByVal extender As ServerModeCoreExtender)
            Me._KeysCriteria = keysCriteria
            Me._Extender = extender
        End Sub

        Public ReadOnly Property KeysCriteria As CriteriaOperator()
        Public ReadOnly Property Extender As ServerModeCoreExtender
        Public Property DefaultSorting As String

        #Region "State handed in by Apply"
        Public ReadOnly Property FilterClause As CriteriaOperator
        Public ReadOnly Property SortInfo As ServerModeOrderDescriptor()
        Public ReadOnly Property GroupCount As Integer
        Public ReadOnly Property SummaryInfo As ServerModeSummaryDescriptor()
        Public ReadOnly Property TotalSummaryInfo As ServerModeSummaryDescriptor()
        #End Region

        Protected MustOverride Function DXCloneCreate() As ServerModeCore
        Protected MustOverride Function EvaluateOnInstance(ByVal row As Object, ByVal criteriaOperator As CriteriaOperator) As Object
        Protected MustOverride Function EvaluateOnInstanceLogical(ByVal startRow As Object, ByVal filter As CriteriaOperator) As Boolean
        Protected MustOverride Function GetUniqueValuesInternal(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal filter As CriteriaOperator) As Object()
        Public MustOverride Function GetAllFilteredAndSortedRows() As IList Implements IListServer.GetAllFilteredAndSortedRows

        Private ReadOnly Property Rows As IList
            Get
                If Me._rows Is Nothing Then Me._rows = Me.GetAllFilteredAndSortedRows()
                Return Me._rows
            End Get
        End Property

        Public Function DXClone() As Object Implements IDXCloneable.DXClone
            Return Me.DXCloneCreate()
        End Function

        #Region "IListServer"
        Public Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)) Implements IListServer.Apply
            Me._FilterClause = filterCriteria
            Me._SortInfo = If(sortInfo Is Nothing, New ServerModeOrderDescriptor() {}, sortInfo.ToArray())
            Me._GroupCount = groupCount
            Me._SummaryInfo = If(groupSummaryInfo Is Nothing, New ServerModeSummaryDescriptor() {}, groupSummaryInfo.ToArray())
            Me._TotalSummaryInfo = If(totalSummaryInfo Is Nothing, New ServerModeSummaryDescriptor() {}, totalSummaryInfo.ToArray())
            Me.Refresh()
        End Sub

        ''' <summary>
        ''' Drops the rows read so far; the next read asks for them again.
        ''' </summary>
        Public Overridable Sub Refresh() Implements IListServer.Refresh
            Me._rows = Nothing
        End Sub

        Public Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs) Implements IListServer.ExceptionThrown
        Public Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs) Implements IListServer.InconsistencyDetected

        ''' <summary>
        ''' The stand-in does no incremental search.
        ''' </summary>
        Public Function FindIncremental(ByVal expression As CriteriaOperator, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean, ByVal ignoreStartRow As Boolean, ByVal allowLoop As Boolean) As Integer Implements IListServer.FindIncremental
            Return -1
        End Function

        Public Function LocateByValue(ByVal expression As CriteriaOperator, ByVal value As Object, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer Implements IListServer.LocateByValue
            Dim i = startIndex
            Do While i >= 0 AndAlso i < Me.Rows.Count
                If Object.Equals(Me.EvaluateOnInstance(Me.Rows(i), expression), value) Then Return i
                i += If(searchUp, -1, 1)
            Loop
            Return -1
        End Function

        Public Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo) Implements IListServer.GetGroupInfo
            Return New List(Of ListSourceGroupInfo)()
        End Function

        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements IListServer.GetRowIndexByKey
            Return Me.LocateByValue(Me.KeysCriteria(0), key, 0, False)
        End Function

        Public Function GetRowKey(ByVal index As Integer) As Object Implements IListServer.GetRowKey
            Return Me.EvaluateOnInstance(Me.Rows(index), Me.KeysCriteria(0))
        End Function

        Public Function GetTotalSummary() As List(Of Object) Implements IListServer.GetTotalSummary
            Return New List(Of Object)()
        End Function

        ''' <summary>
        ''' Values among the rows the filter leaves, or among all rows when includeFilteredOut is set.
        ''' </summary>
        Public Function GetUniqueColumnValues(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean) As Object() Implements IListServer.GetUniqueColumnValues
            Return Me.GetUniqueValuesInternal(expression, maxCount, If(includeFilteredOut, Nothing, Me.FilterClause))
        End Function

        Public Function PrefetchRows(ByVal groupsToPrefetch As ListSourceGroupInfo(), ByVal cancellationToken As CancellationToken) As Boolean Implements IListServer.PrefetchRows
            Return True
        End Function
        #End Region

        #Region "IListServerHints"
        Public Sub HintGridIsPaged(ByVal pageSize As Integer) Implements IListServerHints.HintGridIsPaged
        End Sub

        Public Sub HintMaxVisibleRowsInGrid(ByVal rowsInGrid As Integer) Implements IListServerHints.HintMaxVisibleRowsInGrid
        End Sub
        #End Region

        #Region "IList (read-only)"
        Default Public Property Item(ByVal index As Integer) As Object Implements IList.Item
            Get
                Return Me.Rows(index)
            End Get
            Set(ByVal value As Object)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
            Return Me.Rows.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
            Return Me.Rows.IndexOf(value)
        End Function

        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            Me.Rows.CopyTo(array, index)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        Public Function Add(ByVal value As Object) As Integer Implements IList.Add
            Throw New NotSupportedException()
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
            Throw New NotSupportedException()
        End Sub

        Public Sub Remove(ByVal value As Object) Implements IList.Remove
            Throw New NotSupportedException()
        End Sub

        Public Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
            Throw New NotSupportedException()
        End Sub

        Public Sub Clear() Implements IList.Clear
            Throw New NotSupportedException()
        End Sub
        #End Region
    End Class

    ''' <summary>
    ''' A core whose data work is done by a keyed cache that the derived class creates.
    ''' </summary>
    Partial Public MustInherit Class ServerModeCoreExtendable
        Inherits ServerModeCore

        Protected Sub New(ByVal keysCriteria As CriteriaOperator(), ByVal extender As ServerModeCoreExtender)
            MyBase.New(keysCriteria, extender)
        End Sub

        Protected MustOverride Function CreateCacheCoreExtendable() As ServerModeKeyedCacheExtendable
    End Class

    ''' <summary>
    ''' The rows, keys, counts and groups of one filter, sorting and grouping, fetched through the
    ''' members a derived cache overrides.
    ''' </summary>
    Partial Public MustInherit Class ServerModeKeyedCacheExtendable
        Protected Sub New(ByVal keysCriteria As CriteriaOperator(), ByVal sortInfo As ServerModeOrderDescriptor(), ByVal groupCount As Integer, ByVal summary As ServerModeSummaryDescriptor(), ByVal totalSummary As ServerModeSummaryDescriptor())
            Me._KeysCriteria = keysCriteria
        End Sub

        Public ReadOnly Property KeysCriteria As CriteriaOperator()

        ''' <summary>
        ''' The fullest criteria the rows are known to be fetched by.
        ''' </summary>
        Public Property IsFetchRowsGoodIdeaForSureHint_FullestPossibleCriteria As CriteriaOperator

        Protected Overridable ReadOnly Property ExternalCriteria As CriteriaOperator
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' How many keys one fetch may take after a skip; the stand-in sets no limit of its own.
        ''' </summary>
        Protected Overridable ReadOnly Property MagicNumberTakeKeysUpperLimitAfterSkip As Integer
            Get
                Return Integer.MaxValue
            End Get
        End Property

        ''' <summary>
        ''' The rows whose first key equals one of keys: key = k1 Or key = k2 ...
        ''' </summary>
        Protected Function GetFetchRowsByKeysCondition(ByVal keys As Object()) As CriteriaOperator
            Return CriteriaOperator.Or(keys.Select(Function(k) CType(New BinaryOperator(Me.KeysCriteria(0), New OperandValue(k), BinaryOperatorType.Equal), CriteriaOperator)).ToArray())
        End Function

        Protected MustOverride Sub FetchKeysCore(ByVal source As Object, ByVal skip As Integer, ByVal take As Integer, ByRef keys As IEnumerable, ByRef rows As IEnumerable)
        Protected MustOverride Function FetchPrepare(ByVal where As CriteriaOperator, ByVal order As ServerModeOrderDescriptor()) As Object
        Protected MustOverride Function FetchRowsByKeysCore(ByVal keys As Object()) As IEnumerable
        Protected MustOverride Function FetchRowsCore(ByVal source As Object, ByVal skip As Integer, ByVal take As Integer) As IEnumerable
        Protected MustOverride Function GetCountInternal(ByVal criteriaOperator As CriteriaOperator) As Integer
        Protected MustOverride Function PrepareChildrenInternal(ByVal groupWhere As CriteriaOperator, ByVal groupByDescriptor As ServerModeOrderDescriptor, ByVal summaries As ServerModeSummaryDescriptor()) As ServerModeGroupInfoData()
        Protected MustOverride Function PrepareTopGroupInfoInternal(ByVal summaries As ServerModeSummaryDescriptor()) As ServerModeGroupInfoData
        Protected MustOverride Function EvaluateOnInstance(ByVal row As Object, ByVal criteriaOperator As CriteriaOperator) As Object
        Protected MustOverride Function ResolveKeyType(ByVal singleKeyCriterion As CriteriaOperator) As Type
        Protected MustOverride Function ResolveRowType() As Type
    End Class

    ''' <summary>
    ''' One group: its value, how many rows it holds, and its summary values.
    ''' </summary>
    Partial Public Class ServerModeGroupInfoData
        Public Sub New(ByVal groupValue As Object, ByVal dataRowCount As Integer, ByVal summary As Object())
        End Sub
    End Class

    Public NotInheritable Class ServerModeCommonParameters
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The stand-in leaves the comparison as it is.
        ''' </summary>
        Public Shared Function FixServerModeEtcValue(ByVal theOperator As BinaryOperator) As BinaryOperator
            Return theOperator
        End Function
    End Class

    Public NotInheritable Class IsDesignModeHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Whether the component sits on a designer. The answer is kept in isDesignMode and read
        ''' from there on later calls.
        ''' </summary>
        Public Shared Function GetIsDesignModeBypassable(ByVal component As IComponent, ByRef isDesignMode As Boolean?) As Boolean
            If Not isDesignMode.HasValue Then
                isDesignMode = component IsNot Nothing AndAlso component.Site IsNot Nothing AndAlso component.Site.DesignMode
            End If
            Return isDesignMode.Value
        End Function
    End Class
End Namespace
