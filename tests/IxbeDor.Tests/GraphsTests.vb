Imports EvvaLin.Interfaces
Imports IxbeDor.Classes
Imports IxbeDor.Graphs.DataCollection.Models
Imports IxbeDor.Graphs.DataCollection.Repositories
Imports IxbeDor.Integrations.Classes
Imports IxbeDor.Integrations.Interfaces
Imports Xunit

''' <summary>
''' Runs against the MariaDB that .ci/run starts and fills from Data/datacollection.sql. The
''' IXBEDOR_DB_* variables override the 127.0.0.1 defaults.
''' </summary>
Public Class GraphsRepositoryTests
    Private Class Settings
        Implements IEvvaLinConnectionSettings
        ''' <summary>
        ''' Reads IXBEDOR_DB_ plus the name; an unset variable gives Nothing, and If then falls back
        ''' to the default.
        ''' </summary>
        Private Shared Function Env(name As String, fallback As String) As String
            Return If(Environment.GetEnvironmentVariable("IXBEDOR_DB_" & name), fallback)
        End Function
        ''' <summary>
        ''' Settable and read once at construction, so a test can aim at a database that does not
        ''' exist; the other parts are read each time the connection string is built.
        ''' </summary>
        Public Property Database As String = Env("NAME", "ixbedor")
        Public ReadOnly Property ConnectionString As String Implements IEvvaLinConnectionSettings.ConnectionString
            Get
                Return $"Server={Env("HOST", "127.0.0.1")};Port={Env("PORT", "3306")};Database={Database};User ID={Env("USER", "ixbedor")};Password={Env("PASSWORD", "ixbedor")}"
            End Get
        End Property
    End Class

    Private Class ListLogger
        Implements ILogger
        ''' <summary>
        ''' Keeps every Error message in order; Debug messages are dropped.
        ''' </summary>
        Public ReadOnly Errors As New List(Of String)
        Public Sub [Error](message As String) Implements ILogger.Error
            Errors.Add(message)
        End Sub
        Public Sub Debug(message As String) Implements ILogger.Debug
        End Sub
    End Class

    ''' <summary>
    ''' A new factory and repository on each call, always for agent 1; the optional settings let a
    ''' test substitute its own.
    ''' </summary>
    Private Shared Function Read(computerId As Integer, period As IDataCollectionPoint.Period, Optional settings As Settings = Nothing) As IDataCollectionPoint()
        Dim repository As New DataCollectionPointRepository(New EvvaLinConnectionFactory(), If(settings, New Settings()))
        Return repository.GetDataCollectionPoints(computerId, 1, period).ToArray()
    End Function

    ' The period goes in as an Integer: an attribute argument typed with a library enum makes Mono
    ' read the library's assembly attributes (ThemeInfo, from PresentationFramework) while xunit
    ' discovers the tests, and discovery then fails.
    <Theory>
    <InlineData(CInt(IDataCollectionPoint.Period.Weekly), "2024-01-07=1.5 2024-01-14=2.5")>
    <InlineData(CInt(IDataCollectionPoint.Period.Monthly), "2024-01-01=3 2024-02-01=4")>
    <InlineData(CInt(IDataCollectionPoint.Period.Yearly), "2023-01-01=6 2024-01-01=8")>
    Public Sub EachPeriodReadsItsOwnTableAndRowLayout(period As Integer, expected As String)
        ' Sorted by date because the expected strings list dates ascending; the 0.## format drops
        ' trailing zeros, so 3.00 prints as 3 and 1.50 as 1.5.
        Dim points = Read(10, CType(period, IDataCollectionPoint.Period)).OrderBy(Function(p) p.EventDate)
        Assert.Equal(expected, String.Join(" ", points.Select(Function(p) $"{p.EventDate:yyyy-MM-dd}={p.Value:0.##}")))
    End Sub

    <Fact>
    Public Sub TodayReadsTheLastDayAndDailyAddsTheAverageOfTheRawPoints()
        Dim today = Read(10, IDataCollectionPoint.Period.Today)
        ' Sorted before comparing, so the repository's order does not matter; each point must be
        ' dated no earlier than yesterday.
        Assert.Equal({10D, 20D}, today.Select(Function(p) p.Value).OrderBy(Function(v) v))
        Assert.All(today, Sub(p) Assert.True(p.EventDate >= Date.Today.AddDays(-1)))

        Dim daily = Read(10, IDataCollectionPoint.Period.Daily)
        Assert.Equal({5D, 7D, 43D}, daily.Select(Function(p) p.Value).OrderBy(Function(v) v))
        ' Daily yields 5, 7 and 43; the first two in repository order are 2024-05-01 and
        ' 2024-05-02, so the added point follows them.
        Assert.Equal({New Date(2024, 5, 1), New Date(2024, 5, 2)}, daily.Take(2).Select(Function(p) p.EventDate))
    End Sub

    <Fact>
    Public Sub OnePointIsDroppedExceptForToday()
        ' Computer 11 has a single point: Today returns it, while Yearly returns nothing.
        Assert.Single(Read(11, IDataCollectionPoint.Period.Today))
        Assert.Empty(Read(11, IDataCollectionPoint.Period.Yearly))
    End Sub

    <Fact>
    Public Sub InvalidPeriodThrowsAndDatabaseErrorsAreLoggedAndRethrown()
        Dim ex = Assert.Throws(Of ArgumentException)(Sub() Read(10, CType(99, IDataCollectionPoint.Period)))
        Assert.Equal("Invalid period", ex.Message)

        Dim logger As New ListLogger()
        ' A missing database makes the query fail; the repository must log through the injected
        ' logger and let DatabaseAccessException out, the first error naming agent, computer and
        ' period, with at least one more after it.
        Dim repository As New DataCollectionPointRepository(New EvvaLinConnectionFactory(), New Settings With {.Database = "ixbedor_missing"}) With {._logger = logger}
        Assert.Throws(Of DatabaseAccessException)(Sub() repository.GetDataCollectionPoints(10, 1, IDataCollectionPoint.Period.Yearly))
        Assert.Contains("agentId 1 on computer 10 for period Yearly", logger.Errors(0))
        Assert.True(logger.Errors.Count >= 2)
    End Sub
End Class

Public Class GraphsTileTests
    Private Class CountingState
        Inherits ComputerScreenPluginDataTileStateViewModelBase
        Implements IDataTileStateViewModel
        ''' <summary>
        ''' Shadows with Implements re-implements Tick, so the tile's calls through
        ''' IDataTileStateViewModel land here and are counted.
        ''' </summary>
        Public Ticks As Integer
        Public Sub New()
            MyBase.New(0)
        End Sub
        Public Shadows Sub Tick() Implements IDataTileStateViewModel.Tick
            Ticks += 1
        End Sub
    End Class

    Private Class PluginTile
        Inherits ComputerScreenPluginDataTileViewModelBase
        ''' <summary>
        ''' One counting state per tile state, so a test can see which was ticked or given the
        ''' object id.
        ''' </summary>
        Public ReadOnly Minimized As New CountingState(), Normal As New CountingState(), Maximized As New CountingState()
        Public Sub New(objectId As Integer)
            MyBase.New("tile")
            _objectId = objectId
        End Sub
        Public Overrides ReadOnly Property Guid As Guid
        Public Overrides ReadOnly Property View As IDataTileView
        Public Overrides ReadOnly Property MaximizedViewModel As IDataTileStateViewModel
            Get
                Return Maximized
            End Get
        End Property
        Public Overrides ReadOnly Property MinimizedViewModel As IDataTileStateViewModel
            Get
                Return Minimized
            End Get
        End Property
        Public Overrides ReadOnly Property NormalViewModel As IDataTileStateViewModel
            Get
                Return Normal
            End Get
        End Property
        Public Overrides Sub Initialize(objectHost As IControlCenter6, computerId As Integer)
        End Sub
        Public Overrides Function ChangeContext(computerId As Integer) As Task
            Return Task.CompletedTask
        End Function
    End Class

    Private Class AlternateTile
        Inherits ComputerScreenTileMaxToAlternateViewModel
        Public ReadOnly Minimized As New CountingState(), Normal As New CountingState()
        Public Sub New(objectId As Integer, maxTileGuid As Guid)
            _objectId = objectId
            Me.MaxTileGuid = maxTileGuid
        End Sub
        Public Overrides Property MaxTileGuid As Guid
        Public Overrides ReadOnly Property Name As String
        Public Overrides ReadOnly Property Guid As Guid
        Public Overrides ReadOnly Property View As IDataTileView
        ''' <summary>
        ''' Field initializers run in textual order, so Minimized and Normal already hold their
        ''' instances when these auto-property initializers read them; declaring the fields below
        ''' would leave these properties Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property MinimizedViewModel As IDataTileStateViewModel = Minimized
        Public Overrides ReadOnly Property NormalViewModel As IDataTileStateViewModel = Normal
        Public Overrides Sub Initialize(objectHost As IControlCenter6, computerId As Integer)
        End Sub
        Public Overrides Function ChangeContext(computerId As Integer) As Task
            Return Task.CompletedTask
        End Function
    End Class

    <Fact>
    Public Sub PluginTileMovesTheStateThatBecomesActiveToItsObjectAndTicksOnlyThatOne()
        Dim tile As New PluginTile(7)
        Dim names As New List(Of String)
        AddHandler tile.PropertyChanged, Sub(s, e) names.Add(e.PropertyName)
        ' A new tile is in the Normal state, so the first Tick goes to Normal.
        tile.Tick()
        Assert.Equal(1, tile.Normal.Ticks)

        tile.State = DataTileState.Minimized
        ' Changing State raises only State and moves the object id to the newly active Minimized
        ' state; Normal keeps 0.
        Assert.Equal({"State"}, names)
        Assert.Equal(7, tile.Minimized.ObjectId)
        Assert.Equal(0, tile.Normal.ObjectId)
        tile.Minimized.IsLoading = True
        tile.Tick()
        Assert.Equal(0, tile.Minimized.Ticks)

        tile.State = DataTileState.Maximized
        tile.Tick()
        Assert.Equal(7, tile.Maximized.ObjectId)
        ' Minimized 0 (skipped while loading), Normal 1 (the first tick), Maximized 1.
        Assert.Equal({0, 1, 1}, {tile.Minimized.Ticks, tile.Normal.Ticks, tile.Maximized.Ticks})
    End Sub

    <Fact>
    Public Sub AlternateTileAsksForItsMaxTileInsteadOfMaximizingAndMovesStatesToItsObject()
        Dim target = Guid.NewGuid()
        Dim tile As New AlternateTile(7, target)
        Dim asked As New List(Of Guid)
        AddHandler tile.MaximizeTile, Sub(s, e) asked.Add(e.TileGuid)
        ' Maximizing raises MaximizeTile with MaxTileGuid, and the state falls back to Normal
        ' instead of switching.
        tile.State = DataTileState.Maximized
        Assert.Equal({target}, asked)
        Assert.Equal(DataTileState.Normal, tile.State)

        tile.State = DataTileState.Minimized
        tile.Tick()
        Assert.Equal(7, tile.Minimized.ObjectId)
        Assert.Equal(1, tile.Minimized.Ticks)

        Dim silent As New AlternateTile(7, Guid.Empty)
        AddHandler silent.MaximizeTile, Sub(s, e) asked.Add(e.TileGuid)
        ' With an empty MaxTileGuid no MaximizeTile is raised, so asked still holds only the first
        ' request.
        silent.State = DataTileState.Maximized
        Assert.Single(asked)
    End Sub
End Class
