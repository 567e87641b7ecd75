Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Helpers
Imports IxbeDor.ODataServerMode
Imports IxbeDor.ODataServerMode.Helpers
Imports Microsoft.OData.Client
Imports Xunit

''' <summary>
''' Row type for every OData test here; Born is nullable so one row can lack a date, and Id is the
''' property the source picks as key when its query is set without one.
''' </summary>
Public Class ODataPerson
    Public Property Id As Integer
    Public Property Name As String
    Public Property Age As Integer
    Public Property Born As DateTimeOffset?
End Class

''' <summary>
''' Rows without a property the key can be guessed from.
''' </summary>
Public Class ODataThing
    ''' <summary>
    ''' Code is the only property, so no key can be taken from it and KeyExpression must be set by
    ''' hand before the list asks the service for anything.
    ''' </summary>
    Public Property Code As String
End Class

''' <summary>
''' Rows and criteria shared by the OData tests.
''' </summary>
Public MustInherit Class ODataTestBase
    ''' <summary>
    ''' Ages 30, 40, 30, 20 and 40 make age groups of two, two and one; only Ella has no birth date,
    ''' and relative to Carla's date Anna's is later with a smaller day, Bob's is earlier with a
    ''' larger month and day, and Dan's is the day before.
    ''' </summary>
    Protected Shared Function People() As IQueryable
        Return {New ODataPerson With {.Id = 1, .Name = "Anna", .Age = 30, .Born = New DateTime(2024, 2, 1)},
                New ODataPerson With {.Id = 2, .Name = "Bob", .Age = 40, .Born = New DateTime(2023, 12, 31)},
                New ODataPerson With {.Id = 3, .Name = "Carla", .Age = 30, .Born = New DateTime(2024, 1, 15)},
                New ODataPerson With {.Id = 4, .Name = "Dan", .Age = 20, .Born = New DateTime(2024, 1, 14)},
                New ODataPerson With {.Id = 5, .Name = "Ella", .Age = 40, .Born = Nothing}}.AsQueryable()
    End Function

    ''' <summary>
    ''' Reading this query's ToString gives the request address its operators were turned into
    ''' without contacting the service, which the translation tests compare against.
    ''' </summary>
    Protected Shared Function Service() As DataServiceQuery
        Return New DataServiceContext(New Uri("http://localhost/odata/")).CreateQuery(Of ODataPerson)("People")
    End Function

    ''' <summary>
    ''' A service context that notes the address of each request in asked, then stops the request
    ''' before it is sent.
    ''' </summary>
    Protected Shared Function Stopping(asked As List(Of String)) As DataServiceContext
        ' Both helpers share the same service root, so every address asserted below starts with
        ' it.
        Dim context As New DataServiceContext(New Uri("http://localhost/odata/"))
        ' Throwing from BuildingRequest stops the request before it goes out, and the exception
        ' comes out of whatever call needed the data; a test can then assert both that the call
        ' throws OperationCanceledException and exactly which addresses were built, in order.
        AddHandler context.BuildingRequest, Sub(s, e)
                                                asked.Add(e.RequestUri.ToString())
                                                Throw New OperationCanceledException()
                                            End Sub
        Return context
    End Function

    Protected Shared Function Prop(name As String) As CriteriaOperator
        Return New OperandProperty(name)
    End Function

    ''' <summary>
    ''' The constant always goes on the right; a test that needs it on the left builds its
    ''' BinaryOperator directly.
    ''' </summary>
    Protected Shared Function Compare(left As CriteriaOperator, value As Object, type As BinaryOperatorType) As CriteriaOperator
        Return New BinaryOperator(left, New OperandValue(value), type)
    End Function

    ''' <summary>
    ''' Casts to ODataPerson, so it only suits person rows; comparing id arrays checks both
    ''' membership and order.
    ''' </summary>
    Protected Shared Function Ids(rows As IEnumerable) As Integer()
        Return rows.Cast(Of ODataPerson)().Select(Function(p) p.Id).ToArray()
    End Function
End Class

''' <summary>
''' The same helpers run on the in-memory People query, where they execute, and on a
''' DataServiceQuery, where they become OData request options.
''' </summary>
Public Class ODataLinqHelpersTests
    Inherits ODataTestBase

    <Fact>
    Public Sub FilterSortAndPageRunOnAnInMemorySource()
        ' Age > 25 keeps 1, 2, 3 and 5; Age descending then Name gives Bob 2, Ella 5, Anna 1,
        ' Carla 3; skipping one and taking two leaves 5 and 1.
        Dim query = People().Where(Compare(Prop("Age"), 25, BinaryOperatorType.Greater)) _
            .OrderBy({New ServerModeOrderDescriptor(Prop("Age"), True), New ServerModeOrderDescriptor(Prop("Name"), False)}) _
            .SkipData(1).TakeData(2)
        Assert.Equal({5, 1}, Ids(query))
        ' Only Bob fails the not-equal test, so four of the five rows are counted.
        Assert.Equal(4, People().Where(Compare(Prop("Name"), "Bob", BinaryOperatorType.NotEqual)).CountOfData())
    End Sub

    <Fact>
    Public Sub FieldValuesComeWithTheirRowsAndTheirType()
        ' Each projected value stays paired with the row it came from, so FieldList and
        ' ElementList line up index by index: Anna with row 1, Bob with row 2.
        Dim result = People().TakeData(2).SelectFieldValuesAndRows(Prop("Name"))
        Assert.Equal({"Anna", "Bob"}, result.FieldList.Cast(Of String)())
        Assert.Equal({1, 2}, Ids(result.ElementList))
        ' The element type follows the property's own type, Integer for Age, not Object.
        Assert.Equal(GetType(Integer), People().SelectFieldValues(Prop("Age")).ElementType)
    End Sub

    <Fact>
    Public Sub GroupsCarryValueCountAndSummaries()
        ' Each summary descriptor adds one value to a group's result row, after the group value
        ' and the row count.
        Dim summaries = {New ServerModeSummaryDescriptor(Prop("Id"), [Aggregate].Sum), New ServerModeSummaryDescriptor(Prop("Name"), [Aggregate].Max)}
        ' Groups by Age descending with skip 0 and take 2, so of 40, 30 and 20 only the first two
        ' return: 40 holds Bob and Ella, ids summing to 7, greatest name Ella; 30 holds Anna and
        ' Carla, sum 4, greatest Carla.
        Dim rows = People().GroupBy(Prop("Age"), True, 0, 2).SelectSummary(GetType(ODataPerson), summaries).ToList()
        Assert.Equal(2, rows.Count)
        Assert.Equal(New Object() {40, 2, 7, "Ella"}, rows(0))
        Assert.Equal(New Object() {30, 2, 4, "Carla"}, rows(1))
        ' Grouping on a constant puts all five rows in one group, which still comes back with skip
        ' and take both 0; its average age is 160 / 5 = 32.0.
        Dim total = People().GroupBy(New OperandValue(0), False, 0, 0).SelectSummary(GetType(ODataPerson), {New ServerModeSummaryDescriptor(Prop("Age"), [Aggregate].Avg)}).Single()
        Assert.Equal(New Object() {0, 5, 32.0}, total)
    End Sub

    <Fact>
    Public Sub ADataServiceQueryGetsTheCriteriaAsItsODataRequest()
        ' Contains, a comparison and a negated null test joined with And, so each part's OData
        ' form is checked: contains(...), ge, and not (... eq null).
        Dim criteria = New FunctionOperator(FunctionOperatorType.Contains, Prop("Name"), New OperandValue("a")) And
            Compare(Prop("Age"), 30, BinaryOperatorType.GreaterOrEqual) And New UnaryOperator(UnaryOperatorType.Not, New UnaryOperator(UnaryOperatorType.IsNull, Prop("Born")))
        ' Name descending and Id ascending become "Name desc,Id"; SkipData and TakeData become
        ' $skip and $top.
        Dim query = Service().Where(criteria).OrderBy({New ServerModeOrderDescriptor(Prop("Name"), True), New ServerModeOrderDescriptor(Prop("Id"), False)}).SkipData(5).TakeData(10)
        Assert.Equal("http://localhost/odata/People?$filter=contains(Name,'a') and Age ge 30 and not (Born eq null)&$orderby=Name desc,Id&$skip=5&$top=10", query.ToString())
    End Sub

    <Fact>
    Public Sub GroupsOfADataServiceQueryAreMadeFromTheRowsItsRequestReturns()
        Dim asked As New List(Of String)
        ' Building the grouping sends nothing; the request goes out only when SelectSummary is
        ' enumerated.
        Dim groups = Stopping(asked).CreateQuery(Of ODataPerson)("People").Where(Compare(Prop("Age"), 25, BinaryOperatorType.Greater)).GroupBy(Prop("Age"), False, 0, 0)
        Assert.Throws(Of OperationCanceledException)(Sub() groups.SelectSummary(GetType(ODataPerson), {}).ToList())
        ' The only request carries just the filter, with no grouping or aggregation option, so
        ' groups and summaries are computed from the rows that request returns.
        Assert.Equal({"http://localhost/odata/People?$filter=Age gt 25"}, asked)
    End Sub

    <Fact>
    Public Sub ADateFilterReachesTheServiceAsYearMonthAndDay()
        ' GetDate compared for equality becomes three equalities on year(), month() and day() of
        ' Born rather than one comparison of the whole value.
        Dim query = Service().Where(Compare(New FunctionOperator(FunctionOperatorType.GetDate, Prop("Born")), New DateTime(2024, 1, 15), BinaryOperatorType.Equal))
        Assert.Equal("http://localhost/odata/People?$filter=year(Born) eq 2024 and month(Born) eq 1 and day(Born) eq 15", query.ToString())
    End Sub
End Class

Public Class ODataCriteriaForFilterTests
    Inherits ODataTestBase

    ''' <summary>
    ''' Rows 1 to 4 against Carla's date: Greater gives Anna and Less gives Bob and Dan, yet Anna
    ''' has a smaller day and Bob a larger month and day, so applying the operator to each date part
    ''' alone would misplace both; the split must still order whole dates.
    ''' </summary>
    <Theory>
    <InlineData(BinaryOperatorType.Greater, New Integer() {1})>
    <InlineData(BinaryOperatorType.GreaterOrEqual, New Integer() {1, 3})>
    <InlineData(BinaryOperatorType.Less, New Integer() {2, 4})>
    <InlineData(BinaryOperatorType.LessOrEqual, New Integer() {2, 3, 4})>
    <InlineData(BinaryOperatorType.Equal, New Integer() {3})>
    <InlineData(BinaryOperatorType.NotEqual, New Integer() {1, 2, 4})>
    Public Sub DateComparisonsKeepTheOrderOfWholeDates(type As BinaryOperatorType, expected As Integer())
        ' Ella has no date and is filtered out first, so only rows 1 to 4 take part in the
        ' comparison.
        Dim dated = People().Where(New UnaryOperator(UnaryOperatorType.Not, New UnaryOperator(UnaryOperatorType.IsNull, Prop("Born"))))
        Dim criteria = Compare(New FunctionOperator(FunctionOperatorType.GetDate, Prop("Born")), New DateTime(2024, 1, 15), type)
        Assert.Equal(expected, Ids(dated.Where(criteria)))
    End Sub

    <Fact>
    Public Sub ADateConstantOnTheLeftKeepsTheDirection()
        ' The constant on the left reads reference > date of Born, meaning Born is earlier, so the
        ' answer is Bob and Dan, not the mirrored Anna.
        Dim criteria = New BinaryOperator(New OperandValue(New DateTime(2024, 1, 15)), New FunctionOperator(FunctionOperatorType.GetDate, Prop("Born")), BinaryOperatorType.Greater)
        ' The Id filter drops Ella, the row with no date.
        Assert.Equal({2, 4}, Ids(People().Where(Compare(Prop("Id"), 5, BinaryOperatorType.NotEqual)).Where(criteria)))
    End Sub

    <Fact>
    Public Sub ANullTestOnADateTestsTheRawValue()
        ' IsNull around GetDate tests Born itself, so only Ella, whose Born is Nothing, matches.
        Assert.Equal({5}, Ids(People().Where(New FunctionOperator(FunctionOperatorType.IsNull, New FunctionOperator(FunctionOperatorType.GetDate, Prop("Born"))))))
    End Sub
End Class

Public Class ODataServerModeCoreTests
    Inherits ODataTestBase

    <Fact>
    Public Sub RowsAndUniqueValuesKeepTheFixedFilter()
        ' The fixed filter Age > 25 is given at construction and keeps Dan, aged 20, out of every
        ' result below.
        Dim core As New ODataServerModeCore(People(), "Id", Compare(Prop("Age"), 25, BinaryOperatorType.Greater), New ServerModeCoreExtender())
        ' Apply adds Name contains "a" and Name descending; with the fixed filter Anna, Carla and
        ' Ella remain, ordered 5, 3, 1.
        core.Apply(New FunctionOperator(FunctionOperatorType.Contains, Prop("Name"), New OperandValue("a")), {New ServerModeOrderDescriptor(Prop("Name"), True)}, 0, Nothing, Nothing)
        Assert.Equal({5, 3, 1}, Ids(core.GetAllFilteredAndSortedRows()))
        ' Unique ages come back ascending, and Dan's 20 never appears because the fixed filter
        ' still holds.
        Assert.Equal({30, 40}, core.GetUniqueColumnValues(Prop("Age"), 0, True).Cast(Of Integer)())
        ' A maximum count of 1 cuts the values to the first one, while 0 sets no limit.
        Assert.Equal({30}, core.GetUniqueColumnValues(Prop("Age"), 1, True).Cast(Of Integer)())
    End Sub

    <Fact>
    Public Sub CountRowsKeysGroupsAndTotalsComeFromTheCacheInTheDefaultSorting()
        ' Apply gets no sort of its own, so DefaultSorting orders the rows: Age descending, then
        ' Name ascending.
        Dim core As New ODataServerModeCore(People(), "Id", Nothing, New ServerModeCoreExtender()) With {.DefaultSorting = "Age DESC; Name"}
        ' Group count 2 makes the first two sort columns, Age then Name, the group levels; Sum of
        ' Id is the group summary and Max of Age the total summary.
        core.Apply(Compare(Prop("Age"), 25, BinaryOperatorType.Greater), Nothing, 2, {New ServerModeSummaryDescriptor(Prop("Id"), [Aggregate].Sum)}, {New ServerModeSummaryDescriptor(Prop("Age"), [Aggregate].Max)})
        Assert.Equal(4, core.Count)
        ' Age > 25 leaves Bob 2 and Ella 5 at 40, then Anna 1 and Carla 3 at 30.
        Assert.Equal({2, 5, 1, 3}, Ids(core))
        ' Index 1 is Ella, key 5; key 3 is Carla, at index 3.
        Assert.Equal(5, core.GetRowKey(1))
        Assert.Equal(3, core.GetRowIndexByKey(3))
        Assert.Equal(New Object() {40}, core.GetTotalSummary())
        Dim groups = core.GetGroupInfo(Nothing)
        ' Top level groups by Age: 40 with two rows and id sum 2 + 5 = 7, then 30 with two rows
        ' and 1 + 3 = 4.
        Assert.Equal({"40:2:7", "30:2:4"}, groups.Select(Function(g) $"{g.GroupValue}:{g.ChildDataRowCount}:{g.Summary(0)}"))
        Dim children = core.GetGroupInfo(groups(0))
        ' Passing a group returns its children one level down, grouped by Name, one row each.
        Assert.Equal({"Bob:1:2", "Ella:1:5"}, children.Select(Function(g) $"{g.GroupValue}:{g.ChildDataRowCount}:{g.Summary(0)}"))
        ' A second-level group has no child groups, since only two levels were asked for.
        Assert.Empty(core.GetGroupInfo(children(0)))
    End Sub
End Class

Public Class ODataServerModeSourceTests
    Inherits ODataTestBase

    ''' <summary>
    ''' Exposes the protected InternalList so a test can see when the core can be built.
    ''' </summary>
    Private Class Source
        Inherits ODataServerModeSource

        Public ReadOnly Property Core As ODataServerModeCore
            Get
                Return InternalList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' IsReadyForTakeOff follows Ready, and the fixed filter Age = 30 limits the front end to Anna
    ''' and Carla.
    ''' </summary>
    Private Class Owner
        Implements IODataServerModeFrontEndOwner

        Public Property Ready As Boolean
        Public Function IsReadyForTakeOff() As Boolean Implements IODataServerModeFrontEndOwner.IsReadyForTakeOff
            Return Ready
        End Function
        Public ReadOnly Property ElementType As Type = GetType(ODataPerson) Implements IODataServerModeFrontEndOwner.ElementType
        Public ReadOnly Property Query As IQueryable = People() Implements IODataServerModeFrontEndOwner.Query
        Public ReadOnly Property KeyExpression As String = "Id" Implements IODataServerModeFrontEndOwner.KeyExpression
        Public ReadOnly Property DefaultSorting As String Implements IODataServerModeFrontEndOwner.DefaultSorting
        Public ReadOnly Property FixedFilterCriteria As CriteriaOperator = Compare(Prop("Age"), 30, BinaryOperatorType.Equal) Implements IODataServerModeFrontEndOwner.FixedFilterCriteria
    End Class

    ''' <summary>
    ''' Records the kind of each ListChanged raised by the list the source hands out.
    ''' </summary>
    Private Shared Function Resets(src As ODataServerModeSource) As List(Of ListChangedType)
        Dim events As New List(Of ListChangedType)
        AddHandler DirectCast(src.GetList(), IBindingList).ListChanged, Sub(s, e) events.Add(e.ListChangedType)
        Return events
    End Function

    <Fact>
    Public Sub TheQuerySetsTypeAndKeyAndBothLockOnceTheCoreExists()
        Dim src As New Source()
        ' Before any Query is set, reading the core throws.
        Assert.Throws(Of InvalidOperationException)(Function() src.Core)
        ' Setting Query fills ElementType from the query's element type and KeyExpression with Id.
        src.Query = Service()
        Assert.Equal(GetType(ODataPerson), src.ElementType)
        Assert.Equal("Id", src.KeyExpression)
        Assert.True(src.IsReadyForTakeOff())
        ' Once the core exists, neither Query nor KeyExpression may change.
        Assert.NotNull(src.Core)
        Assert.Throws(Of InvalidOperationException)(Sub() src.Query = Service())
        Assert.Throws(Of InvalidOperationException)(Sub() src.KeyExpression = "Name")
    End Sub

    <Fact>
    Public Sub AKeySetAfterTheListExistsMakesTheListAskTheServiceForRows()
        Dim asked As New List(Of String)
        ' ODataThing offers no key to take, so the list exists without one.
        Dim src As New ODataServerModeSource() With {.Query = Stopping(asked).CreateQuery(Of ODataThing)("Things")}
        Dim list = src.GetList()
        ' Without a key the list reports zero rows and sends no request.
        Assert.Equal(0, list.Count)
        ' Once the key is set, the next Count asks the service for $count, which Stopping cancels.
        src.KeyExpression = "Code"
        Assert.Throws(Of OperationCanceledException)(Function() list.Count)
        Assert.Equal({"http://localhost/odata/Things/$count"}, asked)
    End Sub

    <Fact>
    Public Sub TheListAsksTheServiceForItsCountAndForThePageOfARow()
        Dim asked As New List(Of String)
        Dim src As New ODataServerModeSource() With {.Query = Stopping(asked).CreateQuery(Of ODataPerson)("People")}
        Dim list = DirectCast(src.GetList(), IListServer)
        ' The filter Age > 30 and Name descending carry into each request the list makes.
        list.Apply(Compare(Prop("Age"), 30, BinaryOperatorType.Greater), {New ServerModeOrderDescriptor(Prop("Name"), True)}, 0, Nothing, Nothing)
        Assert.Throws(Of OperationCanceledException)(Function() list.Count)
        ' Row 250 is fetched with the page holding it, $skip=200 and $top=100, rows 200 to 299.
        Assert.Throws(Of OperationCanceledException)(Function() list(250))
        ' The count request carries the filter but no ordering or paging.
        Assert.Equal({"http://localhost/odata/People/$count?$filter=Age gt 30", "http://localhost/odata/People?$filter=Age gt 30&$orderby=Name desc&$skip=200&$top=100"}, asked)
    End Sub

    <Fact>
    Public Sub ADerivedSourceClonesWithItsHandlers()
        ' Source is a subclass; its clone is read back as the base type.
        Dim src As New Source() With {.Query = Service()}
        Dim raised As New List(Of Object)
        ' The handler records the sender of each ExceptionThrown.
        AddHandler src.ExceptionThrown, Sub(s, e) raised.Add(s)
        Dim clone = DirectCast(DirectCast(src, IDXCloneable).DXClone(), ODataServerModeSource)
        Assert.Equal(GetType(ODataPerson), clone.ElementType)
        ' The clone raises with itself as sender and still reaches the handler attached to the
        ' original, so handlers travel with the clone.
        clone.OnExceptionThrown(Nothing)
        Assert.Same(clone, raised.Single())
    End Sub

    <Fact>
    Public Sub ChangesWaitForTheOutermostEndInit()
        Dim src As New ODataServerModeSource()
        Dim events = Resets(src)
        ' Init calls nest: only the EndInit matching the first BeginInit acts on the changes.
        src.BeginInit()
        src.BeginInit()
        src.Query = Service()
        src.EndInit()
        ' After the inner EndInit the query is held but not acted on, and no ListChanged event
        ' fires.
        Assert.False(src.IsReadyForTakeOff())
        Assert.Empty(events)
        src.EndInit()
        Assert.True(src.IsReadyForTakeOff())
        ' The outermost EndInit makes the source ready and raises PropertyDescriptorChanged, then
        ' Reset.
        Assert.Equal({ListChangedType.PropertyDescriptorChanged, ListChangedType.Reset}, events.ToArray())
    End Sub

    <Fact>
    Public Sub TheFrontEndServesRowsOnlyOnceItsOwnerIsReady()
        Dim owner As New Owner()
        ' Built while the owner is not ready, the front end reports no rows.
        Dim list As New ODataServerModeFrontEnd(owner, New ServerModeCoreExtender())
        Assert.Equal(0, list.Count)
        Dim events As New List(Of ListChangedType)
        AddHandler list.ListChanged, Sub(s, e) events.Add(e.ListChangedType)
        owner.Ready = True
        ' CatchUp notices the owner is now ready and raises one Reset.
        list.CatchUp()
        Assert.Equal({ListChangedType.Reset}, events.ToArray())
        ' The owner's fixed Age = 30 leaves Anna and Carla, Name > "B" leaves Carla, so index 0
        ' has key 3.
        list.Apply(Compare(Prop("Name"), "B", BinaryOperatorType.Greater), {New ServerModeOrderDescriptor(Prop("Name"), False)}, 0, Nothing, Nothing)
        Assert.Equal({3}, Ids(list))
        Assert.Equal(3, list.GetRowKey(0))
    End Sub
End Class
