' Renders a TimeSpan as a comma-separated description for one-way WPF bindings. The largest unit
' is taken first and each step works only on what the earlier steps leave.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
    Public Class TimespanToStringConverter
        Implements IValueConverter

        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' The bound value must be a boxed TimeSpan; any other type makes the cast throw.
            Dim span As TimeSpan = CType(value, TimeSpan)
            Dim descriptionList As New List(Of String)
            Dim data As Integer

            ' Units are fixed day counts and ignore the calendar: millennium 365000, century
            ' 36500, decade 3650, year 365, month 28, week 7. Whole units are subtracted after
            ' each match. Example: 400 days gives 1 years and leaves 35, which gives 1 months and
            ' leaves 7, which gives 1 weeks, so the result is "1 years, 1 months, 1 weeks".
            data = span.Days \ 365000
            If data > 0 Then
                descriptionList.Add($"{data} millennia")
                span = span.Subtract(New TimeSpan(365000 * data, 0, 0, 0, 0))
            End If

            data = span.Days \ 36500
            If data > 0 Then
                descriptionList.Add($"{data} centuries")
                span = span.Subtract(New TimeSpan(36500 * data, 0, 0, 0, 0))
            End If

            data = span.Days \ 3650
            If data > 0 Then
                descriptionList.Add($"{data} decades")
                span = span.Subtract(New TimeSpan(3650 * data, 0, 0, 0, 0))
            End If

            data = span.Days \ 365
            If data > 0 Then
                descriptionList.Add($"{data} years")
                span = span.Subtract(New TimeSpan((data) * 365, 0, 0, 0, 0))
            End If

            data = span.Days \ 28
            If data > 0 Then
                descriptionList.Add($"{data} months")
                span = span.Subtract(New TimeSpan(data * 28, 0, 0, 0))
            End If

            data = span.Days \ 7
            If data > 0 Then
                descriptionList.Add($"{data} weeks")
                span = span.Subtract(New TimeSpan(data * 7, 0, 0, 0))
            End If

            ' Days, hours and minutes are subtracted after they are reported, and seconds are only
            ' reported; milliseconds are dropped. Units with a zero count are left out. A span
            ' under one second, or a negative span, yields an empty string, and plurals are fixed,
            ' as in "1 hours".
            If span.Days > 0 Then
                descriptionList.Add($"{span.Days} days")
                span = span.Subtract(New TimeSpan(span.Days, 0, 0, 0))
            End If
            If span.Hours > 0 Then
                descriptionList.Add($"{span.Hours} hours")
                span = span.Subtract(New TimeSpan(span.Hours, 0, 0))
            End If
            If span.Minutes > 0 Then
                descriptionList.Add($"{span.Minutes} minutes")
                span = span.Subtract(New TimeSpan(0, span.Minutes, 0))
            End If
            If span.Seconds > 0 Then
                descriptionList.Add($"{span.Seconds} seconds")
            End If
            Return String.Join(", ", descriptionList)
        End Function

        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
