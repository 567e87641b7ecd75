' Stand-in for the parts of DevExpress WPF core (DevExpress.Xpf.Core, DevExpress.Xpf.Core.Native)
' that the grid files name, which are not served: column chooser state, filter panel base, the
' filter list entry, drag-and-drop helper and layout tree lookup, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports DevExpress.Data.Filtering

Namespace DevExpress.Xpf.Core
    Public Class DefaultColumnChooserState
        Public Property Size As Size
        Public Property Location As Point
    End Class

    ''' <summary>
    ''' A filter with its display text. Two entries with the same filter and text are equal.
    ''' </summary>
    Public Class CriteriaOperatorInfo
        Public Sub New(filterOperator As CriteriaOperator, filterText As String)
            Me.FilterOperator = filterOperator
            Me.FilterText = filterText
        End Sub

        Public ReadOnly Property FilterOperator As CriteriaOperator
        Public ReadOnly Property FilterText As String

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, CriteriaOperatorInfo)
            Return other IsNot Nothing AndAlso Object.Equals(other.FilterOperator, FilterOperator) AndAlso other.FilterText = FilterText
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(FilterText, String.Empty).GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return FilterText
        End Function
    End Class

    Public Class FilterPanelControlBase
        Inherits Control

        Public Shared ReadOnly ActiveFilterInfoProperty As DependencyProperty = DependencyProperty.Register("ActiveFilterInfo", GetType(CriteriaOperatorInfo), GetType(FilterPanelControlBase))
        Public Shared ReadOnly AllowMRUFilterListProperty As DependencyProperty = DependencyProperty.Register("AllowMRUFilterList", GetType(Boolean), GetType(FilterPanelControlBase), New PropertyMetadata(True))
    End Class

    Public Interface ISupportDragDrop
    End Interface

    Public Class IndependentMouseEventArgs
        Inherits EventArgs
    End Class

    Public Class IndependentMouseButtonEventArgs
        Inherits IndependentMouseEventArgs
    End Class

    ''' <summary>
    ''' Drags an element: IsDragging is True from StartDragging to EndDragging.
    ''' </summary>
    Public Class DragDropElementHelper
        Public Sub New(supportDragDrop As ISupportDragDrop, Optional isRelativeMode As Boolean = True)
            Me.SupportDragDrop = supportDragDrop
            Me.IsRelativeMode = isRelativeMode
        End Sub

        Public ReadOnly Property SupportDragDrop As ISupportDragDrop
        Public ReadOnly Property IsRelativeMode As Boolean
        Public Property IsDragging As Boolean

        Protected Overridable Sub StartDragging(offset As Point, e As IndependentMouseEventArgs)
            IsDragging = True
        End Sub

        Protected Overridable Sub EndDragging(e As IndependentMouseButtonEventArgs)
            IsDragging = False
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Core.Native
    Public NotInheritable Class LayoutHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The nearest logical or visual ancestor of type T, or Nothing.
        ''' </summary>
        Public Shared Function FindLayoutOrVisualParentObject(Of T As DependencyObject)(element As DependencyObject) As T
            Dim current = element
            While current IsNot Nothing
                If TypeOf current Is T Then Return DirectCast(current, T)
                current = If(LogicalTreeHelper.GetParent(current), If(TypeOf current Is Visual, VisualTreeHelper.GetParent(current), Nothing))
            End While
            Return Nothing
        End Function
    End Class
End Namespace
