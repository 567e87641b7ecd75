' Stand-in for DevExpress.Data.Helpers (the DevExpress data library), which is not served: the
' server-mode core and cache bases the library derives from, with the members it overrides and
' reads, kept plain. After each Apply or Refresh the core has the derived class create a cache and
' asks it for the count, for rows and keys a page at a time, for the total summary and for groups;
' it keeps the pages it has read and nothing else.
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
    Public Class ServerModeCoreExtender
    End Class

    Public MustInherit Class ServerModeCore
        Implements IListServer, IListServerHints, IDXCloneable

        ''' <summary>
        ''' How many rows one read of the cache takes.
        ''' </summary>
        Private Const PageSize As Integer = 100

        Private _cache As ServerModeKeyedCacheExtendable
        Private _count As Integer?
        Private ReadOnly _pages As New Dictionary(Of Integer, (Keys As Object(), Rows As Object()))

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
        Friend MustOverride Function CreateCache() As ServerModeKeyedCacheExtendable

        ''' <summary>
        ''' The cache of the state that the last Apply handed in, created when first asked for.
        ''' </summary>
        Private ReadOnly Property Cache As ServerModeKeyedCacheExtendable
            Get
                If Me._cache Is Nothing Then Me._cache = Me.CreateCache()
                Return Me._cache
            End Get
        End Property

        ''' <summary>
        ''' The keys and rows of the page that holds the row at index, read from the cache once.
        ''' </summary>
        Private Function PageOf(ByVal index As Integer) As (Keys As Object(), Rows As Object())
            Dim number = index \ PageSize
            Dim page As (Keys As Object(), Rows As Object()) = Nothing
            If Not Me._pages.TryGetValue(number, page) Then
                Dim keys As IEnumerable = Nothing, rows As IEnumerable = Nothing
                Me.Cache.FetchPage(number * PageSize, PageSize, keys, rows)
                page = (keys.Cast(Of Object)().ToArray(), rows.Cast(Of Object)().ToArray())
                Me._pages(number) = page
            End If
            Return page
        End Function

        ''' <summary>
        ''' The sort levels of DefaultSorting: property names separated by ";", each optionally
        ''' followed by ASC or DESC.
        ''' </summary>
        Private Function DefaultSortInfo() As ServerModeOrderDescriptor()
            If String.IsNullOrWhiteSpace(Me.DefaultSorting) Then Return New ServerModeOrderDescriptor() {}
            Return Me.DefaultSorting.Split(";"c).Where(Function(part) Not String.IsNullOrWhiteSpace(part)).Select(
                Function(part)
                    Dim words = part.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Return New ServerModeOrderDescriptor(CriteriaOperator.Parse(words(0)), words.Length > 1 AndAlso words(1).Equals("DESC", StringComparison.OrdinalIgnoreCase))
                End Function).ToArray()
        End Function

        Public Function DXClone() As Object Implements IDXCloneable.DXClone
            Return Me.DXCloneCreate()
        End Function

        #Region "IListServer"
        Public Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)) Implements IListServer.Apply
            Me._FilterClause = filterCriteria
            Me._SortInfo = If(sortInfo Is Nothing OrElse sortInfo.Count = 0, Me.DefaultSortInfo(), sortInfo.ToArray())
            Me._GroupCount = groupCount
            Me._SummaryInfo = If(groupSummaryInfo Is Nothing, New ServerModeSummaryDescriptor() {}, groupSummaryInfo.ToArray())
            Me._TotalSummaryInfo = If(totalSummaryInfo Is Nothing, New ServerModeSummaryDescriptor() {}, totalSummaryInfo.ToArray())
            Me.Refresh()
        End Sub

        ''' <summary>
        ''' Drops the cache, the count and the pages read so far; the next read asks for them again.
        ''' </summary>
        Public Overridable Sub Refresh() Implements IListServer.Refresh
            Me._cache = Nothing
            Me._count = Nothing
            Me._pages.Clear()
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
            Do While i >= 0 AndAlso i < Me.Count
                If Object.Equals(Me.EvaluateOnInstance(Me(i), expression), value) Then Return i
                i += If(searchUp, -1, 1)
            Loop
            Return -1
        End Function

        ''' <summary>
        ''' The groups at the top level (parentGroup Nothing) or within parentGroup, one level per
        ''' grouped sort level; none when nothing is grouped.
        ''' </summary>
        Public Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo) Implements IListServer.GetGroupInfo
            Dim level = If(parentGroup Is Nothing, 0, parentGroup.Level + 1)
            If level >= Me.GroupCount Then Return New List(Of ListSourceGroupInfo)()
            Dim where = parentGroup?.Where
            Return Me.Cache.Children(where, level).Select(Function(g) New ListSourceGroupInfo() With {
                .Level = level, .GroupValue = g.GroupValue, .ChildDataRowCount = g.DataRowCount, .Summary = g.Summary.ToList(),
                .Where = where And New BinaryOperator(Me.SortInfo(level).SortExpression, New OperandValue(g.GroupValue), BinaryOperatorType.Equal)}).ToList()
        End Function

        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements IListServer.GetRowIndexByKey
            For first = 0 To Me.Count - 1 Step PageSize
                Dim at = Array.IndexOf(Me.PageOf(first).Keys, key)
                If at >= 0 Then Return first + at
            Next
            Return -1
        End Function

        Public Function GetRowKey(ByVal index As Integer) As Object Implements IListServer.GetRowKey
            Return Me.PageOf(index).Keys(index Mod PageSize)
        End Function

        Public Function GetTotalSummary() As List(Of Object) Implements IListServer.GetTotalSummary
            Return Me.Cache.TotalSummary().Summary.ToList()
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
                Return Me.PageOf(index).Rows(index Mod PageSize)
            End Get
            Set(ByVal value As Object)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                If Not Me._count.HasValue Then Me._count = Me.Cache.Count()
                Return Me._count.Value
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
            Return Me.IndexOf(value) >= 0
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
            For i = 0 To Me.Count - 1
                If Object.Equals(Me(i), value) Then Return i
            Next
            Return -1
        End Function

        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            For i = 0 To Me.Count - 1
                array.SetValue(Me(i), index + i)
            Next
        End Sub

        Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            For i = 0 To Me.Count - 1
                Yield Me(i)
            Next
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
    Public MustInherit Class ServerModeCoreExtendable
        Inherits ServerModeCore

        Protected Sub New(ByVal keysCriteria As CriteriaOperator(), ByVal extender As ServerModeCoreExtender)
            MyBase.New(keysCriteria, extender)
        End Sub

        Protected MustOverride Function CreateCacheCoreExtendable() As ServerModeKeyedCacheExtendable

        Friend NotOverridable Overrides Function CreateCache() As ServerModeKeyedCacheExtendable
            Return Me.CreateCacheCoreExtendable()
        End Function
    End Class

    ''' <summary>
    ''' The rows, keys, counts and groups of one filter, sorting and grouping, fetched through the
    ''' members a derived cache overrides.
    ''' </summary>
    Public MustInherit Class ServerModeKeyedCacheExtendable
        Protected Sub New(ByVal keysCriteria As CriteriaOperator(), ByVal sortInfo As ServerModeOrderDescriptor(), ByVal groupCount As Integer, ByVal summary As ServerModeSummaryDescriptor(), ByVal totalSummary As ServerModeSummaryDescriptor())
            Me._KeysCriteria = keysCriteria
            Me._SortInfo = sortInfo
            Me._SummaryInfo = summary
            Me._TotalSummaryInfo = totalSummary
        End Sub

        Public ReadOnly Property KeysCriteria As CriteriaOperator()
        Private ReadOnly Property SortInfo As ServerModeOrderDescriptor()
        Private ReadOnly Property SummaryInfo As ServerModeSummaryDescriptor()
        Private ReadOnly Property TotalSummaryInfo As ServerModeSummaryDescriptor()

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

        ''' <summary>
        ''' The rows within the filter, ordered by the sort levels, and their keys: take of them
        ''' after skip.
        ''' </summary>
        Friend Sub FetchPage(ByVal skip As Integer, ByVal take As Integer, ByRef keys As IEnumerable, ByRef rows As IEnumerable)
            Me.FetchKeysCore(Me.FetchPrepare(Nothing, Me.SortInfo), skip, take, keys, rows)
        End Sub

        Friend Function Count() As Integer
            Return Me.GetCountInternal(Nothing)
        End Function

        Friend Function TotalSummary() As ServerModeGroupInfoData
            Return Me.PrepareTopGroupInfoInternal(Me.TotalSummaryInfo)
        End Function

        ''' <summary>
        ''' The groups of the rows within where, by the sort level at level.
        ''' </summary>
        Friend Function Children(ByVal where As CriteriaOperator, ByVal level As Integer) As ServerModeGroupInfoData()
            Return Me.PrepareChildrenInternal(where, Me.SortInfo(level), Me.SummaryInfo)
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
    Public Class ServerModeGroupInfoData
        Public Sub New(ByVal groupValue As Object, ByVal dataRowCount As Integer, ByVal summary As Object())
            Me.GroupValue = groupValue
            Me.DataRowCount = dataRowCount
            Me.Summary = summary
        End Sub

        Public ReadOnly Property GroupValue As Object
        Public ReadOnly Property DataRowCount As Integer
        Public ReadOnly Property Summary As Object()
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
