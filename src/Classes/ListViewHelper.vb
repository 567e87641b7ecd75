' Defines a ColumnHeaders attached property holding a CompositeCollection, set and read through
' the static accessors below.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Classes
Public Class ListViewHelper
    Inherits ListView
    Public Shared ReadOnly ColumnHeadersProperty As DependencyProperty = _
        DependencyProperty.RegisterAttached("ColumnHeaders", GetType(CompositeCollection), _
        GetType(ListViewHelper))

    ''' <summary>
    ''' Registered without metadata, so GetColumnHeaders returns Nothing for any element where it
    ''' was never set.
    ''' </summary>
    Public Shared Sub SetColumnHeaders(ByRef element As DependencyObject, value As CompositeCollection)
        element.SetValue(ColumnHeadersProperty, value)
    End Sub

    Public Shared Function GetColumnHeaders(ByRef element As DependencyObject) As CompositeCollection
        Return DirectCast(element.GetValue(ColumnHeadersProperty), CompositeCollection)
    End Function

End Class
End Namespace
