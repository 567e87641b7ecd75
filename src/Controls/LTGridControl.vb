' Extends the DevExpress grid so that its row-cell context menu is rebuilt from the DataContext
' each time a chosen routed event fires. Setting Mode attaches one shared handler to
' ItemsSourceChanged or FilterChanged. The handler asks an IGridControlMenuProvider for items,
' converts them through MenuItemConvert onto the LTTableView, and appends fixed copy, print and
' export entries.
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports System.Windows

Namespace Controls
    <Obsolete>
    Public NotInheritable Class LTGridControl
        Inherits DevExpress.Xpf.Grid.GridControl

        ''' <summary>
        ''' One delegate is shared by all instances, so RemoveHandler in the Mode setter matches the
        ''' one AddHandler attached, and assigning the same mode twice keeps a single subscription.
        ''' </summary>
        Private Shared _handler As RoutedEventHandler = AddressOf LTGridControl_DataChanged
        ''' <summary>
        ''' Nothing converts to 0, which matches neither enum member, so no handler is attached
        ''' until Mode is assigned.
        ''' </summary>
        Private _mode As MenuChangeMode = Nothing
        Public Property Mode() As MenuChangeMode
            Get
                Return _mode
            End Get
            Set(ByVal value As MenuChangeMode)
                _mode = value
                If value = MenuChangeMode.ItemsSource Then
                    MyBase.RemoveHandler(DataControlBase.ItemsSourceChangedEvent, _handler)
                    MyBase.AddHandler(DataControlBase.ItemsSourceChangedEvent, _handler)
                ElseIf value = MenuChangeMode.Filter Then
                    MyBase.RemoveHandler(DataControlBase.FilterChangedEvent, _handler)
                    MyBase.AddHandler(DataControlBase.FilterChangedEvent, _handler)
                End If
            End Set
        End Property
        Public Enum MenuChangeMode
            Filter = 2
            ItemsSource = 1
        End Enum

        ''' <summary>
        ''' Rebuilds the whole menu on each event, in this order: Preamble, clear, provider items,
        ''' then the fixed entries. If the DataContext is not a provider, nothing happens. Items
        ''' with no CommandParameter get the grid's SelectedItem as it is at rebuild time, not when
        ''' clicked.
        ''' </summary>
        Private Shared Sub LTGridControl_DataChanged(sender As Object, e As RoutedEventArgs)
            Dim g = DirectCast(sender, LTGridControl)
            If TypeOf g.DataContext Is IGridControlMenuProvider Then
                Dim vm As IGridControlMenuProvider = g.DataContext
                Dim tableView As LTTableView = g.View

                vm.Preamble()
                tableView.RowCellMenuCustomizations.Clear()
                For Each item In vm.GetContextMenuItems()
                    If item.CommandParameter Is Nothing Then
                        item.CommandParameter = g.SelectedItem
                    End If
                    tableView.RowCellMenuCustomizations.Add(MenuItemConvert(item))
                Next
                ' Provider items [A, separator] give A, separator, Copy, Print, Export; an empty
                ' list gives only the three fixed entries.
                If tableView.RowCellMenuCustomizations.Count > 0 AndAlso
                        Not TypeOf tableView.RowCellMenuCustomizations.Last Is BarItemSeparator Then
                    tableView.RowCellMenuCustomizations.Add(New BarItemSeparator())
                End If
                tableView.RowCellMenuCustomizations.Add(New BarButtonItem() _
                    With {.Content = "Copy Cell Text", .Command = tableView.CopyCellTextCommand})
                tableView.RowCellMenuCustomizations.Add(New BarButtonItem() _
                    With {.Content = "Print List", .Command = tableView.PrintListCommand, .CommandParameter = tableView})
                tableView.RowCellMenuCustomizations.Add(New BarButtonItem() _
                    With {.Content = "Export To Excel", .Command = tableView.ExportToExcelCommand, .CommandParameter = tableView})
            End If
        End Sub

        ''' <summary>
        ''' The separator test comes first, so a separator with children stays a separator. An item
        ''' with at least one child becomes a submenu whose own Command is dropped, and children
        ''' never get the SelectedItem fallback.
        ''' </summary>
        Private Shared Function MenuItemConvert(item As Interfaces.IContextMenuItem) As IBarManagerControllerAction
            Dim ret As IBarManagerControllerAction = Nothing

            If TypeOf item Is Interfaces.IContextMenuSeparator Then
                ret = New BarItemSeparator()
            ElseIf item.Children IsNot Nothing AndAlso item.Children.Count > 0 Then
                ret = New BarSubItem() _
                    With {.Content = item.Header,
                    .ItemLinksSource = From i In item.Children Select MenuItemConvert(i)}
            Else
                ret = New BarButtonItem() _
                    With {.Content = item.Header,
                    .Command = item.Command,
                    .CommandParameter = item.CommandParameter}
            End If


            Return ret
        End Function
    End Class
End Namespace
