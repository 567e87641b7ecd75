' Yields a TreeViewItem and then each of its descendants in depth-first order, recursing through
' Items. Each child is cast to TreeViewItem.
Imports System.Windows.Controls

Namespace MarkupExtensions
Module TreeViewExtensions
	<Runtime.CompilerServices.Extension()>
	Public Iterator Function Flatten(item As TreeViewItem) As IEnumerable
		Yield item

		If item.Items.Count > 0 Then

			For Each subItem As TreeViewItem In item.Items

				For Each innerItem As TreeViewItem In Flatten(subItem)
					Yield innerItem
				Next
			Next
		End If
	End Function
End Module
End Namespace
