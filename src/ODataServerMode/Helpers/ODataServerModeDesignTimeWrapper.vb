Imports System.Threading
Imports DevExpress.Data
Imports DevExpress.Data.Filtering

Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' The list the front end shows while its owner is not ready: empty and read-only. It accepts
    ''' whatever the grid applies, finds nothing and raises no events.
    ''' </summary>
    Public Class ODataServerModeDesignTimeWrapper
        Inherits ObjectModel.ReadOnlyCollection(Of Object)
        Implements IListServer

        ''' <summary>
        ''' The base collection wraps a new empty list that no other code holds, so Count stays 0
        ''' for the life of the object and no item can ever be read.
        ''' </summary>
        Public Sub New()
            MyBase.New(New List(Of Object)())
        End Sub

        #Region "IListServer"
        ''' <summary>
        ''' Nothing passed in is stored, so the results of every method below stay the same whatever
        ''' filter, sort, grouping or summaries were applied before.
        ''' </summary>
        Public Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)) Implements IListServer.Apply
        End Sub

        Public Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs) Implements IListServer.ExceptionThrown

        Public Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs) Implements IListServer.InconsistencyDetected

        ''' <summary>
        ''' The value -1 means not found. It is returned for any input, because the list has no
        ''' valid index. LocateByValue and GetRowIndexByKey do the same.
        ''' </summary>
        Public Function FindIncremental(ByVal expression As CriteriaOperator, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean, ByVal ignoreStartRow As Boolean, ByVal allowLoop As Boolean) As Integer Implements IListServer.FindIncremental
            Return -1
        End Function

        Public Function LocateByValue(ByVal expression As CriteriaOperator, ByVal value As Object, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer Implements IListServer.LocateByValue
            Return -1
        End Function

        ''' <summary>
        ''' A new empty list is returned on each call, so no group has children, whatever
        ''' parentGroup is.
        ''' </summary>
        Public Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo) Implements IListServer.GetGroupInfo
            Return New List(Of ListSourceGroupInfo)()
        End Function

        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements IListServer.GetRowIndexByKey
            Return -1
        End Function

        ''' <summary>
        ''' Nothing is returned for any index, without a range check, since no row has a key.
        ''' </summary>
        Public Function GetRowKey(ByVal index As Integer) As Object Implements IListServer.GetRowKey
            Return Nothing
        End Function

        ''' <summary>
        ''' Each call returns a new empty list, so a caller that changes it does not affect later
        ''' calls.
        ''' </summary>
        Public Function GetTotalSummary() As List(Of Object) Implements IListServer.GetTotalSummary
            Return New List(Of Object)()
        End Function

        ''' <summary>
        ''' An empty array is returned whatever maxCount and includeFilteredOut are.
        ''' </summary>
        Public Function GetUniqueColumnValues(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean) As Object() Implements IListServer.GetUniqueColumnValues
            Return New Object() {}
        End Function

        Public Function GetAllFilteredAndSortedRows() As IList Implements IListServer.GetAllFilteredAndSortedRows
            Return New List(Of Object)()
        End Function

        ''' <summary>
        ''' True is returned without reading the groups or the cancellation token.
        ''' </summary>
        Public Function PrefetchRows(ByVal groupsToPrefetch() As ListSourceGroupInfo, ByVal cancellationToken As CancellationToken) As Boolean Implements IListServer.PrefetchRows
            Return True
        End Function

        ''' <summary>
        ''' This has no effect, because no data is loaded or cached.
        ''' </summary>
        Public Sub Refresh() Implements IListServer.Refresh
        End Sub
        #End Region
    End Class
End Namespace
