' Maps a NotificationMessageGrade to a brush made from a named WPF colour: Error is red, Warning
' blue and Ok green. Every other value, None included, falls to gray, so Convert never returns
' Nothing.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Imports EvvaLinCommon.ManagedEnums

Namespace Utilities
    Public Class NotificationEnumsToBrushConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
            Implements IValueConverter.Convert
            Dim brush As Object
            ' CType converts the boxed input to the enum; input that cannot convert throws rather
            ' than reaching the gray default.
            Dim grade As NotificationMessageGrade = CType(value, NotificationMessageGrade)
            Select Case grade
                Case NotificationMessageGrade.Error
                    brush = New SolidColorBrush(Colors.Red)
                Case NotificationMessageGrade.Warning
                    brush = New SolidColorBrush(Colors.Blue)
                Case NotificationMessageGrade.Ok
                    brush = New SolidColorBrush(Colors.Green)
                Case Else
                    brush = New SolidColorBrush(Colors.Gray)
            End Select
            Return brush
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object _
            Implements IValueConverter.ConvertBack
            ' Ignores the brush passed in and always reports Ok, so a two-way binding would write
            ' Ok back whatever colour was shown.
            Return NotificationMessageGrade.Ok
        End Function
    End Class
End Namespace
