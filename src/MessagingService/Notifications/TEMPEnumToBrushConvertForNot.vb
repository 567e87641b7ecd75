' Maps a NotificationMessageGrade value to a fixed opaque brush for one-way bindings. Error,
' Warning and Ok each get their own colour. None and any other value return Nothing.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Imports EvvaLinCommon.ManagedEnums

Namespace MessagingService.Notifications
    Public Class TEMPEnumToBrushConvertForNot
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object _
            Implements IValueConverter.Convert
            Dim brush As Object
            ' CType converts the boxed input to the enum; a value of a type that cannot convert
            ' throws here and never reaches Case Else.
            Dim grade As NotificationMessageGrade = CType(value, NotificationMessageGrade)
            Select Case grade
                Case NotificationMessageGrade.None
                    brush = Nothing
                Case NotificationMessageGrade.Error
                    ' A new brush is built on every call, so two bindings never share one brush
                    ' instance.
                    brush = New SolidColorBrush(Color.FromArgb(255, 255, 50, 50))
                Case NotificationMessageGrade.Warning
                    brush = New SolidColorBrush(Color.FromArgb(255, 213, 255, 63))
                Case NotificationMessageGrade.Ok
                    brush = New SolidColorBrush(Color.FromArgb(255, 50, 255, 50))
                Case Else
                    brush = Nothing
            End Select
            Return brush
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object _
            Implements IValueConverter.ConvertBack
            ' Always returns Nothing; the converter only supports the source-to-target direction.
            Return Nothing
        End Function
    End Class
End Namespace
