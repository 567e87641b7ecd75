' Adapts an IQueryable source to the DevExpress keyed server-mode cache by turning fetch, count,
' group and summary requests into queries built with ODataLinqHelpers. The constructor applies the
' external filter once, and every later query starts from that filtered queryable. FetchPrepare
' returns the filtered, ordered query as an Object, and FetchKeysCore and FetchRowsCore cast it
' back to IQueryable before paging it. Group and total summaries read arrays from SelectSummary
' laid out as the group value, the row count, then one value per summary descriptor.
Imports DevExpress.Data.Filtering
Imports DevExpress.Data
Imports System.Linq.Expressions
Imports IxbeDor.ODataServerMode.Helpers
Imports DevExpress.Data.Helpers

Namespace ODataServerMode.Helpers

    Class SummaryNotSupported
    End Class

    Class ODataServerModeCache
        Inherits ServerModeKeyedCacheExtendable
        ''' <summary>
        ''' Source already narrowed by the external filter in the constructor, so each query built
        ''' from it keeps that filter.
        ''' </summary>
        Private ReadOnly _source As IQueryable
        ''' <summary>
        ''' Kept as given, separate from the filtered source, so the ExternalCriteria property can
        ''' report the filter itself.
        ''' </summary>
        Private ReadOnly _ExternalCriteria As CriteriaOperator
        Public Sub New(ByVal source As IQueryable, ByVal filterCriteria As CriteriaOperator, ByVal keyCriteria As CriteriaOperator, ByVal sortInfo As ServerModeOrderDescriptor(), ByVal groupCount As Integer, ByVal summary As ServerModeSummaryDescriptor(), ByVal totalSummary As ServerModeSummaryDescriptor())
            ' The single key criterion is wrapped in a one-element array, which SingleKeyCriteria
            ' later reads back.
            MyBase.New({keyCriteria}, sortInfo, groupCount, summary, totalSummary)
            _ExternalCriteria = filterCriteria
            Me._source = ODataLinqHelpers.Where(source, filterCriteria)
        End Sub

        Protected Overrides ReadOnly Property ExternalCriteria As CriteriaOperator
            Get
                Return _ExternalCriteria
            End Get
        End Property

        Private ReadOnly Property SingleKeyCriteria() As CriteriaOperator
            Get
                ' Gives the first key criterion, or Nothing when there is none, so a missing key
                ' array does not throw here.
                Return If((Me.KeysCriteria IsNot Nothing AndAlso Me.KeysCriteria.Length <> 0), KeysCriteria(0), Nothing)
            End Get
        End Property

        Protected Overrides ReadOnly Property MagicNumberTakeKeysUpperLimitAfterSkip() As Integer
            Get
                ' Caps the base limit at 1024: a base value of 5000 yields 1024, while 500 is
                ' returned unchanged.
                Return If(MyBase.MagicNumberTakeKeysUpperLimitAfterSkip <= 1024, MyBase.MagicNumberTakeKeysUpperLimitAfterSkip, 1024)
            End Get
        End Property

        Protected Overrides Sub FetchKeysCore(ByVal source As Object, ByVal skip As Integer, ByVal take As Integer, ByRef keys As System.Collections.IEnumerable, ByRef rows As System.Collections.IEnumerable)
            Dim queryable As IQueryable = DirectCast(source, IQueryable)
            ' A skip or take of zero or less leaves the query unpaged, so take = 0 means no row
            ' limit.
            If skip > 0 Then
                queryable = ODataLinqHelpers.SkipData(queryable, skip)
            End If
            If take > 0 Then
                queryable = ODataLinqHelpers.TakeData(queryable, take)
            End If
            ' A single query yields both the key values and the rows, so keys and rows come back
            ' from the same paged query.
            Dim keysAndValues As WrapperResult = ODataLinqHelpers.SelectFieldValuesAndRows(queryable, SingleKeyCriteria)
            keys = keysAndValues.FieldList
            rows = keysAndValues.ElementList
        End Sub

        Protected Overrides Function FetchPrepare(ByVal where As CriteriaOperator, ByVal order As ServerModeOrderDescriptor()) As Object
            ' The where condition is added on top of the already filtered source, so rows must
            ' satisfy both filters before ordering.
            Return ODataLinqHelpers.OrderBy(ODataLinqHelpers.Where(_source, where), order)
        End Function

        Protected Overrides Function FetchRowsByKeysCore(ByVal keys() As Object) As IEnumerable
            Dim condition = GetFetchRowsByKeysCondition(keys)
            Dim queryable = ODataLinqHelpers.Where(_source, condition)
            ' Stays Nothing when no row matches, so the caller receives Nothing rather than an
            ' empty list; when created it is sized for one row per key.
            Dim result As List(Of Object) = Nothing
            For Each row In queryable
                If result Is Nothing Then
                    result = New List(Of Object)(keys.Length)
                End If
                result.Add(row)
            Next row
            Return result
        End Function

        Protected Overrides Function FetchRowsCore(ByVal source As Object, ByVal skip As Integer, ByVal take As Integer) As IEnumerable
            Dim queryable As IQueryable = DirectCast(source, IQueryable)
            If skip > 0 Then
                queryable = ODataLinqHelpers.SkipData(queryable, skip)
            End If
            If take > 0 Then
                queryable = ODataLinqHelpers.TakeData(queryable, take)
            End If
            ' As with key fetches, an empty page returns Nothing instead of an empty list.
            Dim result As List(Of Object) = Nothing
            For Each row In queryable
                If result Is Nothing Then
                    result = New List(Of Object)()
                End If
                result.Add(row)
            Next row
            Return result
        End Function

        Protected Overrides Function GetCountInternal(ByVal criteriaOperator As CriteriaOperator) As Integer
            ' Counts rows matching both the external filter and the given criteria.
            Return ODataLinqHelpers.CountOfData(ODataLinqHelpers.Where(_source, criteriaOperator))
        End Function

        Protected Overrides Function PrepareChildrenInternal(ByVal groupWhere As CriteriaOperator, ByVal groupByDescriptor As ServerModeOrderDescriptor, ByVal summaries As ServerModeSummaryDescriptor()) As ServerModeGroupInfoData()
            Dim queryable As IQueryable = ODataLinqHelpers.Where(_source, groupWhere)
            ' Each array from SelectSummary holds the group value at index 0, the row count at 1,
            ' and summaries from index 2; with two summaries an array has four items and summaries
            ' come from indexes 2 and 3.
            Dim result As IEnumerable(Of Object()) = ODataLinqHelpers.SelectSummary(ODataLinqHelpers.GroupBy(queryable, groupByDescriptor.SortExpression, groupByDescriptor.IsDesc, 0, 0), Me._source.ElementType, summaries)
            Dim groupInfoData = New List(Of ServerModeGroupInfoData)()
            Using enumerator As IEnumerator(Of Object()) = result.GetEnumerator()
                Do While enumerator.MoveNext()
                    Dim fieldAndSummaries As IList = enumerator.Current
                    Dim field As Object = fieldAndSummaries(0)
                    Dim count As Integer = CInt(fieldAndSummaries(1))
                    ' Sized to the summary count so index i holds the value for summaries(i).
                    Dim summariesOnly = New Object(summaries.Length - 1) {}
                    For i = 0 To summaries.Length - 1
                        summariesOnly(i) = fieldAndSummaries(i + 2)
                    Next i
                    groupInfoData.Add(New ServerModeGroupInfoData(field, count, summariesOnly))
                Loop
            End Using
            Return groupInfoData.ToArray()
        End Function

        Protected Overrides Function PrepareTopGroupInfoInternal(ByVal summaries As ServerModeSummaryDescriptor()) As ServerModeGroupInfoData
            ' Grouping by the constant 0 places every row in one group, so its first array carries
            ' the overall count and totals.
            Dim result As IEnumerable(Of Object()) = ODataLinqHelpers.SelectSummary(ODataLinqHelpers.GroupBy(_source, New OperandValue(0), False, 0, 0), Me._source.ElementType, summaries)
            Using enumerator As IEnumerator(Of Object()) = result.GetEnumerator()
                If enumerator.MoveNext() Then
                    Dim fieldAndSummaries As IList = enumerator.Current
                    Dim count As Integer = CInt(fieldAndSummaries(1))
                    Dim summaryOnly = New Object(summaries.Length - 1) {}
                    For i = 0 To summaries.Length - 1
                        summaryOnly(i) = fieldAndSummaries(i + 2)
                    Next i
                    Return New ServerModeGroupInfoData(Nothing, count, summaryOnly)
                End If
            End Using
            ' With no rows there is no group, so a zero count is returned with one empty summary
            ' slot per descriptor.
            Return New ServerModeGroupInfoData(Nothing, 0, New Object(summaries.Length - 1) {})
        End Function

        Protected Overrides Function EvaluateOnInstance(ByVal row As Object, ByVal criteriaOperator As CriteriaOperator) As Object
            ' Evaluates the criteria against one in-memory row, using the source element type and
            ' the converter from ODataServerModeCore.
            Return CriteriaToQueryableExtender.EvaluateOnInstance(ODataServerModeCore.ConverterForInstance, Me._source.ElementType, row, criteriaOperator)
        End Function

        Protected Overrides Function ResolveKeyType(ByVal singleKeyCriterion As CriteriaOperator) As Type
            ' The key type is taken from the element type of a projection of the key over at most
            ' one row.
            Return ODataLinqHelpers.SelectFieldValues(ODataLinqHelpers.TakeData(_source, 1), singleKeyCriterion).ElementType
        End Function

        Protected Overrides Function ResolveRowType() As Type
            Return _source.ElementType
        End Function
    End Class
End Namespace
