' Stand-in for DevExpress.Data (the DevExpress data library), which is not served: the list-server
' contract that grids bind to in server mode, the descriptors handed through it, the placeholder of
' a row not loaded yet, sort order and column information, kept plain.
Imports System.Threading
Imports DevExpress.Data.Filtering

Namespace DevExpress.Data
    ''' <summary>
    ''' A list whose rows stay on the server: the grid hands it filter, sorting, grouping and
    ''' summaries, and asks it for rows, keys, groups and values.
    ''' </summary>
    Public Interface IListServer
        Inherits IList

        Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor))
        Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs)
        Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs)
        Function FindIncremental(ByVal expression As CriteriaOperator, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean, ByVal ignoreStartRow As Boolean, ByVal allowLoop As Boolean) As Integer
        Function LocateByValue(ByVal expression As CriteriaOperator, ByVal value As Object, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer
        Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo)
        Function GetRowIndexByKey(ByVal key As Object) As Integer
        Function GetRowKey(ByVal index As Integer) As Object
        Function GetTotalSummary() As List(Of Object)
        Function GetUniqueColumnValues(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean) As Object()
        Function GetAllFilteredAndSortedRows() As IList
        Function PrefetchRows(ByVal groupsToPrefetch As ListSourceGroupInfo(), ByVal cancellationToken As CancellationToken) As Boolean
        Sub Refresh()
    End Interface

    Public Interface IListServerHints
        Sub HintGridIsPaged(ByVal pageSize As Integer)
        Sub HintMaxVisibleRowsInGrid(ByVal rowsInGrid As Integer)
    End Interface

    ''' <summary>
    ''' A data source whose rows are narrowed by a filter of its own.
    ''' </summary>
    Public Interface IFilteredDataSource
        Property Filter As CriteriaOperator
    End Interface

    ''' <summary>
    ''' One sort level: the expression sorted by and its direction.
    ''' </summary>
    Public Class ServerModeOrderDescriptor
        Public Sub New(ByVal sortExpression As CriteriaOperator, ByVal isDesc As Boolean)
            Me.SortExpression = sortExpression
            Me.IsDesc = isDesc
        End Sub

        Public ReadOnly Property SortExpression As CriteriaOperator
        Public ReadOnly Property IsDesc As Boolean
    End Class

    ''' <summary>
    ''' One summary: the aggregate and the expression it aggregates.
    ''' </summary>
    Public Class ServerModeSummaryDescriptor
        Public Sub New(ByVal summaryExpression As CriteriaOperator, ByVal summaryType As [Aggregate])
            Me.SummaryExpression = summaryExpression
            Me.SummaryType = summaryType
        End Sub

        Public ReadOnly Property SummaryExpression As CriteriaOperator
        Public ReadOnly Property SummaryType As [Aggregate]
    End Class

    ''' <summary>
    ''' One group of a list server: its level, value, row count and summary values.
    ''' </summary>
    Public Class ListSourceGroupInfo
        Public Property Level As Integer
        Public Property GroupValue As Object
        Public Property ChildDataRowCount As Integer
        Public Property Summary As List(Of Object)

        ''' <summary>
        ''' The rows of the group, for the list server that made it.
        ''' </summary>
        Friend Property Where As CriteriaOperator
    End Class

    ''' <summary>
    ''' Stands for a row that is still being loaded.
    ''' </summary>
    Public Class NotLoadedObject
    End Class

    Public Class ServerModeExceptionThrownEventArgs
        Inherits EventArgs
    End Class

    Public Class ServerModeInconsistencyDetectedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Set by a handler that deals with the inconsistency itself.
        ''' </summary>
        Public Property Handled As Boolean
    End Class

    Public Enum ColumnSortOrder
        None
    End Enum

    Public Interface IDataColumnInfo
        ReadOnly Property FieldName As String
    End Interface
End Namespace
