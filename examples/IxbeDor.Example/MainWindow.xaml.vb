Imports IxbeDor.Controls.GridControl.Classes
Imports IxbeDor.Controls.SearchableTree.Classes
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Services.WindowService

''' <summary>
''' A tree and a grid on their view models, and a button that opens a dialog through the
''' WindowService.
''' </summary>
Class MainWindow
    ''' <summary>
    ''' Bound from the window's XAML through DataContext, so it must be assigned before
    ''' InitializeComponent runs.
    ''' </summary>
    Public ReadOnly Property Tree As SearchableTreeViewModel
    Public ReadOnly Property Grid As ComputerGridViewModel

    Public Sub New()
        Dim clients As New SearchableTreeItem("Clients", 1)
        ' Each child is both added to Children and given Parent explicitly, so the link exists in
        ' both directions.
        clients.Children.Add(New SearchableTreeItem("North office", 2) With {.Parent = clients})
        clients.Children.Add(New SearchableTreeItem("South office", 3) With {.Parent = clients})
        ' The tree gets a single root, Clients, holding two offices.
        Tree = New SearchableTreeViewModel(New ISearchableTreeItem() {clients})
        Grid = New ComputerGridViewModel()

        InitializeComponent()
        ' Setting DataContext to the window itself lets XAML bindings reach Tree and Grid by name.
        DataContext = Me
        ' Runs the refresh once at startup with no parameter, so the grid first shows the two rows
        ' GetItems returns.
        Grid.RefreshCommand.Execute(Nothing)
    End Sub

    Private Sub OpenDialog_Click(sender As Object, e As RoutedEventArgs)
        ' A new service is made on each click, and SetParent is called before ShowDialog.
        Dim service As New WindowService()
        service.SetParent(Me)
        service.ShowDialog("Hello from IxbeDor.", "Example", Enums.DialogButtons.Ok)
    End Sub
End Class

''' <summary>
''' Row type of the grid; its property names are the ones the columns' PropertyName values point to.
''' </summary>
Public Class Computer
    Public Property Name As String
    Public Property OperatingSystem As String
End Class

''' <summary>
''' A grid of a few computers; GetItems is what RefreshCommand loads.
''' </summary>
Public Class ComputerGridViewModel
    Inherits GridControlViewModel(Of Computer)

    Public Sub New()
        ' Each instance gets a fresh Guid, and both columns are marked IsDefault.
        MyBase.New(Guid.NewGuid(), {New GridColumn With {.Name = "Name", .PropertyName = "Name", .Header = "Name", .IsDefault = True},
                                    New GridColumn With {.Name = "OperatingSystem", .PropertyName = "OperatingSystem", .Header = "Operating system", .IsDefault = True}})
    End Sub

    Public Overrides Function GetItems() As Task(Of IEnumerable(Of Computer))
        ' Returns an already completed task, so refreshing always yields the same two fixed rows.
        Return Task.FromResult(Of IEnumerable(Of Computer))({New Computer With {.Name = "FRONT-DESK", .OperatingSystem = "Windows 10"},
                                                            New Computer With {.Name = "BACKUP-01", .OperatingSystem = "Windows Server 2019"}})
    End Function
End Class
