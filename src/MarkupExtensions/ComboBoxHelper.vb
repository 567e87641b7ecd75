' Attached ItemsSource property for a ComboBox that replaces the list of items while keeping the
' SelectedItem binding intact. When the attached value changes, the callback detaches the existing
' SelectedItem binding, assigns the new list to the combo's own ItemsSource, and then reattaches
' the same binding. As a result, the selection change caused by swapping the items is not written
' back through the binding.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Controls.Primitives

Namespace MarkupExtensions
    Public Class ComboBoxHelper
        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
        DependencyProperty.RegisterAttached(
         "ItemsSource", GetType(IEnumerable),
         GetType(ComboBoxHelper),
         New PropertyMetadata(Nothing, AddressOf ItemsSourcePropertyChanged))

        Public Shared Sub SetItemsSource(ByVal element As UIElement,
                                         ByVal value As IEnumerable(Of Object))
            element.SetValue(ItemsSourceProperty, value)
        End Sub

        Public Shared Function GetItemsSource(ByVal element As UIElement) As IEnumerable(Of Object)
            Return CType(element.GetValue(ItemsSourceProperty), IEnumerable(Of Object))
        End Function

        ''' <summary>
        ''' Elements that are not a ComboBox are ignored. For example, a combo with SelectedItem
        ''' bound to a view model is given a new list: the binding is removed, the list is set, and
        ''' the binding is restored, so the view model keeps its value.
        ''' </summary>
        Public Shared Sub ItemsSourcePropertyChanged(ByVal element As DependencyObject,
                                                     ByVal e As DependencyPropertyChangedEventArgs)
            Dim combo As ComboBox = TryCast(element, ComboBox)

            If combo IsNot Nothing Then

                Dim binding As Binding =
                BindingOperations.GetBinding(combo, Selector.SelectedItemProperty)
                ' Clearing the binding before the assignment keeps the selection reset that comes
                ' with the new items from reaching the binding source.
                BindingOperations.ClearBinding(combo, Selector.SelectedItemProperty)

                Try
                    combo.ItemsSource = CType(e.NewValue, IEnumerable)
                Finally
                    If binding IsNot Nothing Then
                        BindingOperations.SetBinding(combo, Selector.SelectedItemProperty,
                                                     binding)
                    End If
                End Try
            End If
        End Sub
    End Class
End Namespace
