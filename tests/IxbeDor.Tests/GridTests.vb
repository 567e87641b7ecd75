Imports IxbeDor.Controls.GridControl.Classes
Imports IxbeDor.Services.ViewFinder.Interfaces
Imports Xunit

''' <summary>
''' Mono lacks PresentationCore/Framework: the grid here gets a cell view finder factory of its own
''' (the default builds a ViewFinder, whose FrameworkElement-bound methods Mono cannot load), and it is
''' used through its class, not its interfaces (IKeyBindingProvider names KeyBinding).
''' VolatileGridControlViewModel always takes the default factory, so it gets no test under Mono.
''' </summary>
Public Class GridControlViewModelTests
    Private Class NoCellViews
        Implements IViewFinderFactory(Of String)

        Public Function Create() As IViewFinder(Of String) Implements IViewFinderFactory(Of String).Create
            Return Nothing
        End Function
    End Class

    Private Class Rows
        Inherits GridControlViewModel(Of String)

        Public Property Result As Func(Of Task(Of IEnumerable(Of String)))

        Public Sub New()
            MyBase.New(Guid.NewGuid(), cellViewFinderFactory:=New NoCellViews())
        End Sub

        Public Overrides Function GetItems() As Task(Of IEnumerable(Of String))
            Return Result.Invoke()
        End Function
    End Class

    Private Shared Function Watch(model As Rows) As List(Of String)
        Dim names As New List(Of String)
        AddHandler model.PropertyChanged, Sub(s, e) names.Add(e.PropertyName)
        Return names
    End Function

    <Fact>
    Public Sub RefreshFillsItemsFromGetItemsAndCountsThem()
        Dim model As New Rows With {.Result = Function() Task.FromResult(Of IEnumerable(Of String))({"a", "b", "c"})}
        Dim names = Watch(model)
        model.RefreshCommand.Execute(Nothing)
        Assert.Equal({"a", "b", "c"}, model.Items.ToArray())
        Assert.Equal(3, model.TotalItemCount)
        Assert.False(model.IsLoading)
        Assert.Equal({"IsLoading", "TotalItemCount", "IsLoading", "Items"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub FailedRefreshKeepsTheRowsAndCountItHad()
        Dim model As New Rows With {.Result = Function() Task.FromResult(Of IEnumerable(Of String))({"a"})}
        model.RefreshCommand.Execute(Nothing)
        model.Result = Function() Task.FromException(Of IEnumerable(Of String))(New InvalidOperationException())
        model.RefreshCommand.Execute(Nothing)
        Assert.Equal({"a"}, model.Items.ToArray())
        Assert.Equal(1, model.TotalItemCount)
        Assert.False(model.IsLoading)
    End Sub

    <Fact>
    Public Sub ChangesToTheItemsAreReportedAsATotalItemCountChange()
        Dim model As New Rows()
        Dim names = Watch(model)
        model.Items.Add("a")
        model.Items.Clear()
        Assert.Equal({"TotalItemCount", "TotalItemCount"}, names.ToArray())
    End Sub
End Class
