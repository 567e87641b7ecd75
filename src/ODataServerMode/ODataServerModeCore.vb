' Server-mode core for DevExpress data controls that does its work as LINQ queries over an
' IQueryable, always combining a fixed criteria with the user's filter. The base class drives it.
' It asks for a keyed cache, which is built here over the source with the merged criteria, sort,
' grouping and summaries. It also asks for unique values, clones and per-row evaluation. The fixed
' criteria can be swapped at run time through SetFixedCriteria or the IFilteredDataSource Filter
' property, and both of these refresh the core. Criteria become expressions through two shared
' converters, one for queries and one for single objects.
Imports System.Reflection
Imports System.Reflection.Emit
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.Data.Helpers
Imports DevExpress.Data.Linq
Imports IxbeDor.ODataServerMode.Helpers
Namespace ODataServerMode
    Public Class ODataServerModeCore
        Inherits ServerModeCoreExtendable

        Implements IFilteredDataSource

        Private ReadOnly _Source As IQueryable

        Private _FixedCriteria As CriteriaOperator

        Public ReadOnly Property FixedCriteria As CriteriaOperator
            Get
                Return _FixedCriteria
            End Get
        End Property

        Public Overridable Sub SetFixedCriteria(ByVal op As CriteriaOperator)
            ' Compares by reference, so an equal but distinct criteria object still triggers
            ' Refresh, while passing the same instance again does nothing.
            If Not Object.ReferenceEquals(Me._FixedCriteria, op) Then
                Me._FixedCriteria = op
                Me.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' The base class holds an array of key criteria. This core uses only the first entry, and
        ''' returns Nothing when the array is missing or empty.
        ''' </summary>
        Private ReadOnly Property SingleKeyCriteria As CriteriaOperator
            Get
                If Me.KeysCriteria Is Nothing OrElse Me.KeysCriteria.Length = 0 Then Return Nothing
                Return Me.KeysCriteria(0)
            End Get
        End Property

        Public Sub New(ByVal source As IQueryable, ByVal keyExpression As String, ByVal fixedFilterCriteria As CriteriaOperator, ByVal extender As ServerModeCoreExtender)
            Me.New(source, CriteriaOperator.Parse(keyExpression), fixedFilterCriteria, extender)
        End Sub

        Public Sub New(ByVal source As IQueryable, ByVal keyExpression As CriteriaOperator, ByVal fixedFilterCriteria As CriteriaOperator, ByVal extender As ServerModeCoreExtender)
            ' The single key is wrapped in a one-element array for the base class.
            MyBase.New(New CriteriaOperator() {keyExpression}, extender)
            Me._Source = source
            Me._FixedCriteria = fixedFilterCriteria
        End Sub

        ''' <summary>
        ''' Shared by all instances and created once in the Shared constructor.
        ''' </summary>
        Private Shared ReadOnly _Converter As ICriteriaToExpressionConverter

        Private Shared ReadOnly _ConverterForInstance As ICriteriaToExpressionConverter

        Public Shared ReadOnly Property Converter As ICriteriaToExpressionConverter
            Get
                Return _Converter
            End Get
        End Property

        Public Shared ReadOnly Property ConverterForInstance As ICriteriaToExpressionConverter
            Get
                Return _ConverterForInstance
            End Get
        End Property

        Shared Sub New()
            _Converter = New CriteriaToExpressionConverter()
            _ConverterForInstance = New CriteriaToExpressionConverterForObjects()
        End Sub

        ''' <summary>
        ''' Chooses a key property by name, ignoring case. A property named after the type plus "id"
        ''' wins immediately. Otherwise a property named "id" is used, and otherwise the result is
        ''' an empty string. For example, for type Order, "OrderID" is returned even if "Id" comes
        ''' earlier in the list. Any reflection error also gives an empty string.
        ''' </summary>
        Public Shared Function GuessKeyExpression(ByVal objectType As Type) As String
            Try
                Dim props As PropertyInfo() = objectType.GetProperties()

                Dim IdProperty As PropertyInfo = Nothing
                Dim idName As String = objectType.Name.ToLowerInvariant() & "id"
                For Each prop As PropertyInfo In props
                    If prop.Name.ToLowerInvariant() = idName Then Return prop.Name
                    If prop.Name.ToLowerInvariant() = "id" Then IdProperty = prop
                Next prop

                If IdProperty IsNot Nothing Then Return IdProperty.Name
            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

        Protected Overrides Function CreateCacheCoreExtendable() As ServerModeKeyedCacheExtendable
            ' The cache receives the fixed criteria ANDed with the user's FilterClause as its
            ' filter and again as its hint, plus the single key and the current sort, group count
            ' and summaries.
            Return New ODataServerModeCache(Me._Source, Me.FixedCriteria And Me.FilterClause, Me.SingleKeyCriteria, Me.SortInfo, Me.GroupCount, Me.SummaryInfo, Me.TotalSummaryInfo) With {.IsFetchRowsGoodIdeaForSureHint_FullestPossibleCriteria = (Me.FixedCriteria And Me.FilterClause)}
        End Function

        ''' <summary>
        ''' Each value once, in the order first met, and no more than maxCount of them when it is
        ''' above zero. Any failure while building or running the query gives an empty array
        ''' instead of an exception.
        ''' </summary>
        Protected Overrides Function GetUniqueValuesInternal(ByVal expression As CriteriaOperator, ByVal maxCount As Integer, ByVal filter As CriteriaOperator) As Object()
            Try
                ' Filters by the fixed criteria ANDed with the caller's filter argument rather
                ' than FilterClause, then projects each row to the expression's value.
                Dim queryCore = Me._Source.Where(Me.FixedCriteria And filter).SelectFieldValues(expression)
                Dim resultList = New List(Of Object)()
                For Each value As Object In queryCore
                    ' Contains compares with Equals, so duplicates are detected by value, not by
                    ' reference.
                    If Not resultList.Contains(value) Then resultList.Add(value)
                    ' Stops reading the source once enough values are found.
                    If maxCount > 0 AndAlso resultList.Count >= maxCount Then Exit For
                Next value

                Return resultList.ToArray()
            Catch
            End Try
            Return New Object(-1) {}
        End Function

        Protected Overrides Function DXCloneCreate() As ServerModeCore
            ' The clone shares the same source, fixed criteria and extender, and keeps only the
            ' first key.
            Return New ODataServerModeCore(Me._Source, Me.SingleKeyCriteria, Me.FixedCriteria, Me.Extender)
        End Function

        Protected Overrides Function EvaluateOnInstance(ByVal row As Object, ByVal criteriaOperator As CriteriaOperator) As Object
            ' Evaluates the criteria against a single in-memory row, using the object converter
            ' and the source's element type.
            Return Helpers.CriteriaToQueryableExtender.EvaluateOnInstance(ODataServerModeCore.ConverterForInstance, Me._Source.ElementType, row, criteriaOperator)
        End Function

        Protected Overrides Function EvaluateOnInstanceLogical(ByVal startRow As Object, ByVal filter As CriteriaOperator) As Boolean
            Dim res As Boolean? = CType(Helpers.CriteriaToQueryableExtender.EvaluateOnInstance(ODataServerModeCore.ConverterForInstance, Me._Source.ElementType, startRow, filter), Boolean?)
            ' A Nothing result is treated as False, so the row counts as not matching.
            Return If(Not res.HasValue, False, res.Value)
        End Function

        Public Overrides Function GetAllFilteredAndSortedRows() As System.Collections.IList
            ' Runs the whole filtered and sorted query and copies every row into a list, without
            ' paging.
            Dim query = Me._Source.Where(Me.FixedCriteria And Me.FilterClause).OrderBy(Me.SortInfo)
            Dim resultList = New List(Of Object)()
            For Each row As Object In query
                resultList.Add(row)
            Next row

            Return resultList
        End Function

        ''' <summary>
        ''' Reading returns only the fixed criteria, not the user's FilterClause. Writing goes
        ''' through SetFixedCriteria and so refreshes the core when the instance differs.
        ''' </summary>
        Public Property Filter As CriteriaOperator Implements IFilteredDataSource.Filter
            Get
                Return Me.FixedCriteria
            End Get

            Set(ByVal value As CriteriaOperator)
                Me.SetFixedCriteria(value)
            End Set
        End Property

    End Class
End Namespace
