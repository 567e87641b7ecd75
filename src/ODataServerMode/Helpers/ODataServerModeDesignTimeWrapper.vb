Imports System.Threading
Imports DevExpress.Data
Imports DevExpress.Data.Filtering

Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' The list the front end shows while its owner is not ready: empty and read-only. It accepts
    ''' whatever the grid applies, finds nothing and raises no events.
    ''' </summary>
    Public Class ODataServerModeDesignTimeWrapper
        Implements IListServer

        #Region "IListServer"
        Public Sub Apply(ByVal filterCriteria As CriteriaOperator, ByVal sortInfo As ICollection(Of ServerModeOrderDescriptor), ByVal groupCount As Integer, ByVal groupSummaryInfo As ICollection(Of ServerModeSummaryDescriptor), ByVal totalSummaryInfo As ICollection(Of ServerModeSummaryDescriptor)) Implements IListServer.Apply
        End Sub

        Public Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs) Implements IListServer.ExceptionThrown

        Public Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs) Implements IListServer.InconsistencyDetected

        Public Function FindIncremental(ByVal expression As CriteriaOperator, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean, ByVal ignoreStartRow As Boolean, ByVal allowLoop As Boolean) As Integer Implements IListServer.FindIncremental
            Return -1
        End Function

        Public Function LocateByValue(ByVal expression As CriteriaOperator, ByVal value As Object, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer Implements IListServer.LocateByValue
            Return -1
        End Function

        Public Function GetGroupInfo(ByVal parentGroup As ListSourceGroupInfo) As List(Of ListSourceGroupInfo) Implements IListServer.GetGroupInfo
            Return New List(Of ListSourceGroupInfo)()
        End Function

        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements IListServer.GetRowIndexByKey
            Return -1
        End Function

        Public Function GetRowKey(ByVal index As Integer) As Object Implements IListServer.GetRowKey
            Return Nothing
        End Function

        Public Function GetTotalSummary() As List(Of Object) Implements IListServer.GetTotalSummary
            Return New List(Of Object)()
        End Function

        Public Function GetUniqueColumnValues(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean) As Object() Implements IListServer.GetUniqueColumnValues
            Return New Object() {}
        End Function

        Public Function GetAllFilteredAndSortedRows() As IList Implements IListServer.GetAllFilteredAndSortedRows
            Return New List(Of Object)()
        End Function

        Public Function PrefetchRows(ByVal groupsToPrefetch() As ListSourceGroupInfo, ByVal cancellationToken As CancellationToken) As Boolean Implements IListServer.PrefetchRows
            Return True
        End Function

        Public Sub Refresh() Implements IListServer.Refresh
        End Sub
        #End Region

        #Region "IList"
        Default Public Property Item(ByVal index As Integer) As Object Implements IList.Item
            Get
                Throw New ArgumentOutOfRangeException(NameOf(index))
            End Get
            Set(ByVal value As Object)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return 0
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

        Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
            Return False
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
            Return -1
        End Function

        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New Object() {}.GetEnumerator()
        End Function
        #End Region
    End Class
End Namespace
