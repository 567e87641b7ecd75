Imports IxbeDor.Interfaces

Namespace Classes
''' <summary>
''' Builds filtered copies of context-menu trees. Submenus are cloned, while runnable items,
''' headers, separators and empty command-less items are returned as the same instances, so a
''' selection made in the menu lands on the caller's item.
''' </summary>
Public NotInheritable Class ContextMenuHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Passing Nothing returns an empty list. A submenu is kept only if at least one child
    ''' survives. The result never starts or ends with a separator and never has two separators in a
    ''' row, at any level.
    ''' </summary>
    Public Shared Function Sanitize(items As IEnumerable(Of IContextMenuItem)) As IEnumerable(Of IContextMenuItem)

        Dim sanitizedItems As New List(Of IContextMenuItem)
        If items Is Nothing Then
            Return sanitizedItems
        End If

        For Each item In items
            If item.Children IsNot Nothing AndAlso item.Children.Count > 0 Then
                ' Item has children, don't check for CanExecute. Just clone the item and its
                ' children (recursively) and add to the return list.
                Dim clonedItem = ContextMenuHelper.Clone(item)
                If item.Children IsNot Nothing Then SilentlyAddRange(clonedItem, Sanitize(item.Children))

                ' A submenu whose children were all filtered out is dropped entirely.
                If clonedItem.Children.Count > 0 Then
                    sanitizedItems.Add(clonedItem)
                End If
            Else
                ' Item has no children (or collection is empty which is odd).
                If ContextMenuHelper.MayExecute(item) Then
                    ' Item may execute, add it itself to the return list.
                    sanitizedItems.Add(item)
                ElseIf TypeOf item Is IContextMenuHeader OrElse TypeOf item Is IContextMenuSeparator Then
                    ' This is the same instance, not a copy, so disposing the sanitized list also
                    ' disposes this item in the source menu.
                    sanitizedItems.Add(item)
                ElseIf item.Command Is Nothing AndAlso item.Children IsNot Nothing AndAlso item.Children.Count = 0 Then
                    ' When Children is Nothing this branch does not match, so a command-less item
                    ' with no collection is dropped.
                    sanitizedItems.Add(item)
                End If

            End If
        Next

        ' This has to run after filtering, because removed commands can leave separators next to
        ' each other.
        ContextMenuHelper.RemoveDuplicateSeparators(sanitizedItems)

        ' Now, two duplicate separators that should never be next to each other are both gone, so
        ' now if there is a lingering separator at the beginning or end, clear it.
        If sanitizedItems.Count > 0 AndAlso TypeOf sanitizedItems.First() Is IContextMenuSeparator Then
            sanitizedItems.RemoveAt(0)
        End If

        If sanitizedItems.Count > 0 AndAlso TypeOf sanitizedItems.Last() Is IContextMenuSeparator Then
            sanitizedItems.RemoveAt(sanitizedItems.Count - 1)
        End If

        Return sanitizedItems

    End Function

    ''' <summary>
    ''' An item without a command is not runnable. A command that throws is logged with the item
    ''' header and also treated as not runnable.
    ''' </summary>
    Private Shared Function MayExecute(item As IContextMenuItem) As Boolean
        ' This try is supposedly an optimization that won't even execute the method for performance reasons
        ' (pulling from a DataBase maybe?).  However, we've found that the method actually does throw
        ' exceptions and therefore, we've added this "flawed" but better than nothing fix
        Try
            Return If(item.Command?.MayExecute(item.CommandParameter), False)
        Catch ex As Exception
            Logger.Instance.LogException(ex, $"ITEM_HEADER={item.Header}")
        End Try
        Return False
    End Function

    Private Shared Function Clone(item As IContextMenuItem) As IContextMenuItem

        ' Children are not copied, so the clone starts with an empty children collection;
        ' SilentlyAddRange links the sanitized children to it. Header and separator subclasses
        ' become plain ContextMenuItem instances.
        Return New ContextMenuItem(item.Header, item.Command, item.CommandParameter, item.IsSelected, item.SelectionMode)
    End Function

    Private Shared Sub SilentlyAddRange(item As IContextMenuItem, children As IEnumerable(Of IContextMenuItem))
        ' Clone() doesn't set the children parameters because then the entire menu graph would be cloned
        ' recursively which is unnecessary.  We will do the SIlentlyAddRange here to add the cloned children
        If item.Children IsNot Nothing Then
            ' Notifications stay off during the bulk add, and the previous setting is restored
            ' afterwards rather than forced back on.
            Dim originalValue As Boolean = item.Children.SuppressCollectionChanged
            item.Children.SuppressCollectionChanged = True
            children = children.ToList()
            For Each child In children
                child.Parent = item
            Next
            item.Children.AddRange(children, False)
            item.Children.SuppressCollectionChanged = originalValue
        End If

    End Sub

    ''' <summary>
    ''' Children are cleaned before the list itself. Each pass removes the second separator of an
    ''' adjacent pair, so [Sep, Sep, Sep, A] takes two passes to become [Sep, A].
    ''' </summary>
    Private Shared Sub RemoveDuplicateSeparators(items As IList(Of IContextMenuItem))

        For Each item In items
            If item.Children IsNot Nothing Then
                RemoveDuplicateSeparators(item.Children)
            End If
        Next

        Dim duplicateSeparator As IContextMenuItem = Nothing
        Do

            ' Loop continuously looking for duplicate separators (separators next to each other in the list)
            ' until no more are found.
            duplicateSeparator = FindDuplicateSeparator(items)
            If duplicateSeparator IsNot Nothing Then
                ' Removal happens here, outside the enumeration in FindDuplicateSeparator, because
                ' changing a list while enumerating it throws.
                items.Remove(duplicateSeparator)
            End If
        Loop While duplicateSeparator IsNot Nothing

    End Sub

    ''' <summary>
    ''' Finds a duplicate separator in the collection.  A duplicate separator is defined as two separators next to each other in the collection.
    ''' </summary>
    ''' <param name="items">The collection to search in.</param>
    ''' <returns>The second duplicate separator found or NULL if none.</returns>
    Private Shared Function FindDuplicateSeparator(items As IEnumerable(Of IContextMenuItem)) As IContextMenuItem

        Dim prevItemWasSeparator As Boolean = False
        For Each item In items
            If TypeOf item Is IContextMenuSeparator Then
                If prevItemWasSeparator Then
                    Return item
                Else
                    prevItemWasSeparator = True
                End If
            Else
                prevItemWasSeparator = False
            End If
        Next

        Return Nothing
    End Function

End Class
End Namespace
