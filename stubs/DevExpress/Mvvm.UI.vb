' Stand-in for DevExpress MVVM UI helpers (DevExpress.Mvvm.UI), which are not served: the
' event-args converter base and the tree walk the library names.
Imports System.Windows
Imports System.Windows.Media

Namespace DevExpress.Mvvm.UI
    ''' <summary>
    ''' Base of converters that turn an event's arguments into a command parameter.
    ''' </summary>
    Public MustInherit Class EventArgsConverterBase(Of TArgs)
        Protected MustOverride Function Convert(sender As Object, args As TArgs) As Object
    End Class

    Public NotInheritable Class LayoutTreeHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The visual parents of element, nearest first, up to the root.
        ''' </summary>
        Public Shared Iterator Function GetVisualParents(element As DependencyObject) As IEnumerable(Of DependencyObject)
            Dim parent = VisualTreeHelper.GetParent(element)
            While parent IsNot Nothing
                Yield parent
                parent = VisualTreeHelper.GetParent(parent)
            End While
        End Function
    End Class
End Namespace
