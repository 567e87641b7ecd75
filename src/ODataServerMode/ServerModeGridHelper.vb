' Adds two attached properties that keep a view model in step with a DevExpress GridControl's
' selection when rows may be loaded asynchronously. SelectedItems hooks SelectionChanged and, on
' each change, rebuilds the bound list from the selected row handles, unwrapping thread-safe proxy
' rows and skipping rows that are still loading. SelectedItem works in both directions:
' CurrentItemChanged writes the grid's unwrapped current item into the property, and a value set
' from outside focuses the matching row. The row is found either by a key lookup through the items
' source's KeyExpression or by assigning CurrentItem directly.
Imports System.Collections
Imports System.Windows
Imports DevExpress.Data
Imports DevExpress.Data.Async.Helpers
Imports DevExpress.Xpf.Grid
Imports System.Windows.Threading

Namespace ODataServerMode
Public Class ServerModeGridHelper
    ' SelectedItems
    Public Shared SelectedItemsProperty As DependencyProperty = DependencyProperty.RegisterAttached("SelectedItems", GetType(IList), GetType(ServerModeGridHelper), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedItemsChanged)))

    Public Shared Sub SetSelectedItems(ByVal element As DependencyObject, ByVal value As IList)
        element.SetValue(SelectedItemsProperty, value)
    End Sub

    Public Shared Function GetSelectedItems(ByVal element As DependencyObject) As IList
        Return DirectCast(element.GetValue(SelectedItemsProperty), IList)
    End Function

    Private Shared Sub OnSelectedItemsChanged(ByVal d As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim grid = TryCast(d, GridControl)
        If grid IsNot Nothing Then
            ' Removing before adding keeps a single subscription when the property is assigned
            ' repeatedly; a new delegate to the same shared method compares equal, so the removal
            ' matches.
            RemoveHandler grid.SelectionChanged, New GridSelectionChangedEventHandler(AddressOf GridSelectionChangedHandler)
            AddHandler grid.SelectionChanged, New GridSelectionChangedEventHandler(AddressOf GridSelectionChangedHandler)
        End If
    End Sub

    Private Shared Sub GridSelectionChangedHandler(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs)
        Try
            Dim grid = TryCast(sender, GridControl)

            If grid Is Nothing Then Return

            Dim selectedItems As IList = GetSelectedItems(grid)

            If selectedItems Is Nothing Then Return

            ' The list is emptied and then filled again from the full set of handles, so it always
            ' mirrors the whole current selection; an empty selection leaves it empty.
            selectedItems.Clear()

            Dim [handles] As Integer() = grid.GetSelectedRowHandles()

            If [handles] Is Nothing OrElse [handles].Length = 0 Then Return
            For Each handle As Integer In [handles]
                Dim row As Object = grid.GetRow(handle)
                ' NotLoadedObject stands for a row still being fetched; such rows are skipped, so
                ' the list can end up shorter than the number of selected handles.
                If row Is Nothing OrElse TypeOf row Is NotLoadedObject Then
                    Continue For
                End If
                Dim proxyRow As ReadonlyThreadSafeProxyForObjectFromAnotherThread = TryCast(row,
                    ReadonlyThreadSafeProxyForObjectFromAnotherThread)
                If proxyRow IsNot Nothing Then
                    ' The original row is stored rather than the proxy, so the bound list holds
                    ' the same objects the data source produced.
                    selectedItems.Add(proxyRow.OriginalRow)
                Else
                    selectedItems.Add(row)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ' SelectedItem
    Public Shared SelectedItemProperty As DependencyProperty = DependencyProperty.RegisterAttached("SelectedItem", GetType(Object), GetType(ServerModeGridHelper), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedItemChanged), New CoerceValueCallback(AddressOf CoerceSelectedItemChanged)))

    Public Shared Sub SetSelectedItem(ByVal element As DependencyObject, ByVal value As Object)
        element.SetValue(SelectedItemProperty, value)
    End Sub

    Public Shared Function GetSelectedItem(ByVal element As DependencyObject) As Object
        Return element.GetValue(SelectedItemProperty)
    End Function

    ''' <summary>
    ''' The coerce callback runs on every set, even when the value is unchanged and the changed
    ''' callback would not fire, so the CurrentItemChanged handler gets attached on the first
    ''' assignment whatever the value.
    ''' </summary>
    Private Shared Function CoerceSelectedItemChanged(ByVal d As DependencyObject, ByVal baseValue As Object) As Object
        Dim grid = TryCast(d, GridControl)
        If grid IsNot Nothing Then
            RemoveHandler grid.CurrentItemChanged, New CurrentItemChangedEventHandler(AddressOf GridCurrentItemChangedHandler)
            AddHandler grid.CurrentItemChanged, New CurrentItemChangedEventHandler(AddressOf GridCurrentItemChangedHandler)
        End If
        Return baseValue
    End Function

    Private Shared Sub OnSelectedItemChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim grid = TryCast(d, GridControl)
        If grid IsNot Nothing Then
            ' Detaching stops the focus change below from raising CurrentItemChanged and writing
            ' back into this property; the handler is attached again at the end of this block.
            RemoveHandler grid.CurrentItemChanged, New CurrentItemChangedEventHandler(AddressOf GridCurrentItemChangedHandler)
            ' KeyExpression is read by reflection because the items source type is not known here;
            ' a source without that property falls through to the CurrentItem or clearing
            ' branches.
            Dim keyExpressionProperty = If(grid.ItemsSource Is Nothing, Nothing, grid.ItemsSource.[GetType]().GetProperty("KeyExpression"))
            Dim keyExpression As String = Nothing
            If keyExpressionProperty IsNot Nothing Then
                keyExpression = TryCast(keyExpressionProperty.GetValue(grid.ItemsSource), String)
            End If
            If e.NewValue IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(keyExpression) Then
                ' Example: with KeyExpression "Id" and a new value whose Id is 42, the grid is
                ' asked for the row where Id equals 42.
                Dim keyProperty = e.NewValue.GetType().GetProperty(keyExpression)
                If keyProperty IsNot Nothing Then
                    grid.FindRowByValueAsync(keyExpression, keyProperty.GetValue(e.NewValue)).ContinueWith(
                        Sub(t)
                            ' The continuation can run off the UI thread, so the focus change is
                            ' marshalled through the grid's Dispatcher; it runs after the handler
                            ' has been attached again, so that focus change is written back
                            ' through CurrentItemChanged.
                            grid.Dispatcher.Invoke(
                                Sub()
                                    ' Integer.MinValue is the result for a key that was not found;
                                    ' in that case the first row is focused instead.
                                    If t.Result = Integer.MinValue Then
                                        grid.View.MoveFirstRow()
                                    Else
                                        grid.View.FocusedRowHandle = t.Result
                                    End If
                                End Sub)
                        End Sub)
                End If
            ElseIf e.NewValue IsNot Nothing AndAlso TypeOf grid.ItemsSource Is IEnumerable Then
                ' Without a usable key expression the item is made current directly, which only
                ' works if the grid can find that same object in its source.
                grid.CurrentItem = e.NewValue
            Else
                ' A Nothing value, or a source that is not enumerable, clears focus by setting the
                ' row handle to Integer.MinValue.
                grid.View.FocusedRowHandle = Integer.MinValue
            End If
            AddHandler grid.CurrentItemChanged, New CurrentItemChangedEventHandler(AddressOf GridCurrentItemChangedHandler)
        End If
    End Sub

    Private Shared Sub GridCurrentItemChangedHandler(ByVal sender As Object, ByVal e As CurrentItemChangedEventArgs)
        Try
            Dim item As Object = e.NewItem

            ' A row still loading is not written back, so the property keeps its previous value
            ' until the real row arrives.
            If TypeOf item Is NotLoadedObject Then Return

            Dim proxyRow As ReadonlyThreadSafeProxyForObjectFromAnotherThread = TryCast(item,
                ReadonlyThreadSafeProxyForObjectFromAnotherThread)
            If proxyRow IsNot Nothing Then
                item = proxyRow.OriginalRow
            End If

            Dim grid = TryCast(sender, GridControl)

            If grid Is Nothing Then Return

            ' Writing the property runs OnSelectedItemChanged, which detaches this handler,
            ' refocuses the same row, and attaches the handler again.
            SetSelectedItem(grid, item)

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
