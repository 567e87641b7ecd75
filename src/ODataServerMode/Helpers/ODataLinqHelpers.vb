Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports Microsoft.OData.Client

Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' Query building for the OData server mode. Each call adds a LINQ expression to the IQueryable
    ''' it is given, with the criteria turned into expressions by ODataServerModeCore.Converter, so
    ''' that on a DataServiceQuery the filter, sorting and paging become the OData request
    ''' ($filter, $orderby, $skip, $top) and on an in-memory source they run as LINQ to objects.
    ''' </summary>
    Public Module ODataLinqHelpers

        Private Function Lambda(ByVal elementType As Type, ByVal criteria As CriteriaOperator) As LambdaExpression
            Dim pe = Expression.Parameter(elementType, "")
            Return Expression.Lambda(ODataServerModeCore.Converter.Convert(pe, criteria), pe)
        End Function

        Private Function CallQueryable(ByVal source As IQueryable, ByVal methodName As String, ByVal typeArguments As Type(), ByVal ParamArray arguments As Expression()) As IQueryable
            Return source.Provider.CreateQuery(Expression.Call(GetType(Queryable), methodName, typeArguments, {source.Expression}.Concat(arguments).ToArray()))
        End Function

        ''' <summary>
        ''' The OData client translates neither GroupBy nor a projection to a single value. For a
        ''' DataServiceQuery those run on the client, over the rows the service returns for the
        ''' query built so far; any other source is returned as it is.
        ''' </summary>
        Private Function OnClient(ByVal source As IQueryable) As IQueryable
            If Not TypeOf source Is DataServiceQuery Then Return source
            Dim rows = GetType(ODataLinqHelpers).GetMethod(NameOf(RowsOf), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).MakeGenericMethod(source.ElementType)
            Return Queryable.AsQueryable(DirectCast(rows.Invoke(Nothing, {source}), IEnumerable))
        End Function

        ''' <summary>
        ''' The rows of source, read when enumerated, behind an enumerable that is no IQueryable, so
        ''' that LINQ to objects does not hand the query back to source's provider.
        ''' </summary>
        Private Iterator Function RowsOf(Of T)(ByVal source As IEnumerable(Of T)) As IEnumerable(Of T)
            For Each row In source
                Yield row
            Next
        End Function

        ''' <summary>
        ''' Keeps the rows that meet the criteria; Nothing keeps every row. The criteria are first
        ''' prepared for the service by CriteriaForFilter.
        ''' </summary>
        <Extension()>
        Public Function Where(ByVal source As IQueryable, ByVal criteria As CriteriaOperator) As IQueryable
            criteria = CriteriaForFilter.Prepare(criteria)
            If criteria Is Nothing Then Return source
            Return CallQueryable(source, "Where", {source.ElementType}, Expression.Quote(Lambda(source.ElementType, criteria)))
        End Function

        ''' <summary>
        ''' Sorts by each descriptor in turn: the first with OrderBy, the rest with ThenBy. Nothing
        ''' or no descriptors leaves the order as it is.
        ''' </summary>
        <Extension()>
        Public Function OrderBy(ByVal source As IQueryable, ByVal sortInfo As ServerModeOrderDescriptor()) As IQueryable
            If sortInfo Is Nothing Then Return source
            Dim first As Boolean = True
            For Each descriptor In sortInfo
                Dim key = Lambda(source.ElementType, descriptor.SortExpression)
                Dim methodName = If(first, "OrderBy", "ThenBy") & If(descriptor.IsDesc, "Descending", "")
                source = CallQueryable(source, methodName, {source.ElementType, key.Body.Type}, Expression.Quote(key))
                first = False
            Next
            Return source
        End Function

        <Extension()>
        Public Function SkipData(ByVal source As IQueryable, ByVal count As Integer) As IQueryable
            Return CallQueryable(source, "Skip", {source.ElementType}, Expression.Constant(count))
        End Function

        <Extension()>
        Public Function TakeData(ByVal source As IQueryable, ByVal count As Integer) As IQueryable
            Return CallQueryable(source, "Take", {source.ElementType}, Expression.Constant(count))
        End Function

        ''' <summary>
        ''' The number of rows, asked of the query's provider ($count on a DataServiceQuery).
        ''' </summary>
        <Extension()>
        Public Function CountOfData(ByVal source As IQueryable) As Integer
            Return source.Provider.Execute(Of Integer)(Expression.Call(GetType(Queryable), "Count", {source.ElementType}, source.Expression))
        End Function

        ''' <summary>
        ''' The value of the criteria for each row. The element type of the result is the type of
        ''' that value, known before anything runs.
        ''' </summary>
        <Extension()>
        Public Function SelectFieldValues(ByVal source As IQueryable, ByVal criteria As CriteriaOperator) As IQueryable
            Return CriteriaToQueryableExtender.MakeSelect(OnClient(source), ODataServerModeCore.Converter, criteria)
        End Function

        ''' <summary>
        ''' Reads the rows once and gives them with the value of the criteria for each, in the
        ''' same order.
        ''' </summary>
        <Extension()>
        Public Function SelectFieldValuesAndRows(ByVal source As IQueryable, ByVal criteria As CriteriaOperator) As WrapperResult
            Dim field = Lambda(source.ElementType, criteria)
            Dim getter = Expression.Lambda(Expression.Convert(field.Body, GetType(Object)), field.Parameters).Compile()
            Dim result As New WrapperResult()
            For Each row As Object In source
                result.ElementList.Add(row)
                result.FieldList.Add(getter.DynamicInvoke(row))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Groups the rows by the value of the criteria, ordered by that value (descending when
        ''' isDesc), then skips and takes groups where skip and take are above zero.
        ''' </summary>
        <Extension()>
        Public Function GroupBy(ByVal source As IQueryable, ByVal criteria As CriteriaOperator, ByVal isDesc As Boolean, ByVal skip As Integer, ByVal take As Integer) As IQueryable
            source = OnClient(source)
            Dim key = Lambda(source.ElementType, criteria)
            Dim groups = CallQueryable(source, "GroupBy", {source.ElementType, key.Body.Type}, Expression.Quote(key))
            Dim g = Expression.Parameter(groups.ElementType, "g")
            Dim groupKey = Expression.Lambda(Expression.Property(g, "Key"), g)
            groups = CallQueryable(groups, If(isDesc, "OrderByDescending", "OrderBy"), {groups.ElementType, key.Body.Type}, Expression.Quote(groupKey))
            If skip > 0 Then groups = SkipData(groups, skip)
            If take > 0 Then groups = TakeData(groups, take)
            Return groups
        End Function

        ''' <summary>
        ''' One array per group from GroupBy: the group value, the row count, then one value per
        ''' summary in the order given.
        ''' </summary>
        <Extension()>
        Public Function SelectSummary(ByVal groups As IQueryable, ByVal elementType As Type, ByVal summaries As ServerModeSummaryDescriptor()) As IEnumerable(Of Object())
            Dim g = Expression.Parameter(groups.ElementType, "g")
            Dim items As New List(Of Expression) From {Expression.Property(g, "Key"), Expression.Call(GetType(Enumerable), "Count", {elementType}, g)}
            For Each summary In summaries
                items.Add(SummaryOf(g, elementType, summary))
            Next
            Dim row = Expression.Lambda(Expression.NewArrayInit(GetType(Object), items.Select(Function(i) Expression.Convert(i, GetType(Object)))), g)
            Return DirectCast(CallQueryable(groups, "Select", {groups.ElementType, GetType(Object())}, Expression.Quote(row)), IEnumerable(Of Object()))
        End Function

        ''' <summary>
        ''' Count counts the rows of the group; Sum and Avg add up values of a type Enumerable can
        ''' add up, other numbers as Decimal.
        ''' </summary>
        Private Function SummaryOf(ByVal g As ParameterExpression, ByVal elementType As Type, ByVal summary As ServerModeSummaryDescriptor) As Expression
            If summary.SummaryType = [Aggregate].Count Then Return Expression.Call(GetType(Enumerable), "Count", {elementType}, g)
            Dim value = Lambda(elementType, summary.SummaryExpression)
            Select Case summary.SummaryType
                Case [Aggregate].Min, [Aggregate].Max
                    Return Expression.Call(GetType(Enumerable), summary.SummaryType.ToString(), {elementType, value.Body.Type}, g, value)
                Case [Aggregate].Sum, [Aggregate].Avg
                    Dim valueType = If(Nullable.GetUnderlyingType(value.Body.Type), value.Body.Type)
                    If Not {GetType(Integer), GetType(Long), GetType(Single), GetType(Double), GetType(Decimal)}.Contains(valueType) Then
                        Dim asDecimal = If(valueType Is value.Body.Type, GetType(Decimal), GetType(Decimal?))
                        value = Expression.Lambda(Expression.Convert(value.Body, asDecimal), value.Parameters)
                    End If
                    Return Expression.Call(GetType(Enumerable), If(summary.SummaryType = [Aggregate].Sum, "Sum", "Average"), {elementType}, g, value)
                Case Else
                    Throw New NotSupportedException(summary.SummaryType.ToString())
            End Select
        End Function
    End Module
End Namespace
