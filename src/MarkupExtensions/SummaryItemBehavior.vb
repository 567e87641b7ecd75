' Adds the grid summary items listed in SummaryItems to the grid's TotalSummary collection when
' the behavior attaches.
Imports System.Windows
Imports DevExpress.Mvvm.UI.Interactivity
Imports DevExpress.Xpf.Grid

Namespace MarkupExtensions
Public Class SummaryItemBehavior
	Inherits Behavior(Of GridControl)

#Region "Properties"

	Public Property SummaryItems As IEnumerable(Of GridSummaryItem)
		Get
			Return DirectCast(GetValue(SummaryItemsProperty), IEnumerable(Of GridSummaryItem))
		End Get

		Set(value As IEnumerable(Of GridSummaryItem))
			SetValue(SummaryItemsProperty, value)
		End Set
	End Property

	Public Shared SummaryItemsProperty As DependencyProperty = DependencyProperty.Register("SummaryItems", GetType(IEnumerable(Of GridSummaryItem)), GetType(SummaryItemBehavior), New PropertyMetadata(Nothing))

#End Region 'Properties

#Region "Methods"

	Protected Overrides Sub OnAttached()
		MyBase.OnAttached()

		' Items are copied only once, at attach. A value set or changed afterwards is not added,
		' and nothing is removed when the behavior detaches.
		If SummaryItems IsNot Nothing Then
			For Each s In SummaryItems
				AssociatedObject.TotalSummary.Add(s)

			Next
		End If
	End Sub

#End Region 'Methods
End Class
End Namespace
