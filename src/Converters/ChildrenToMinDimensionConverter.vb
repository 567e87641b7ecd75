Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports IxbeDor.Converters.ChildrenToMinDimensionConverter

Namespace Converters
    ''' <summary>
    ''' Folds the values of a WPF multi-binding into one Double along the axis chosen by Dimension,
    ''' so bound sizes and margins add up to a single length. Conversion is one-way only.
    ''' </summary>
    Public Class ChildrenToMinDimensionConverter
        Implements IMultiValueConverter

        Enum DimensionType
            Height
            Width
        End Enum

        ''' <summary>
        ''' An unset Dimension is Height, the enum's zero member, so Top and Bottom are used unless
        ''' Width is assigned.
        ''' </summary>
        Property Dimension As DimensionType

        ''' <summary>
        ''' Sums every Double, plus Top and Bottom (or Left and Right for Width) of every Thickness;
        ''' other types are ignored. Example: Height with 20.0 and Thickness(0,5,0,5) gives 30.0.
        ''' </summary>
        Public Function Convert(values() As Object, targetType As Type, parameter As Object, _
                culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            ' Starting at zero means an empty values array returns 0.0.
            Dim CumulativeMargin As Double = 0.0
            For Each val In values
                ' A boxed Integer, Nothing or DependencyProperty.UnsetValue fails both type tests
                ' and adds nothing.
                If TypeOf val Is Double Then
                    CumulativeMargin += CDbl(val)
                ElseIf TypeOf val Is Thickness Then
                    Dim NewThickness = CType(val, Thickness)
                    ' Any value other than Width takes the vertical branch.
                    If Me.Dimension = DimensionType.Width Then
                        CumulativeMargin += NewThickness.Left + NewThickness.Right
                    Else
                        CumulativeMargin += NewThickness.Top + NewThickness.Bottom
                    End If
                End If
            Next
            ' Always a boxed Double, whatever targetType asks for.
            Return CumulativeMargin
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, _
                culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
