Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Imports EvvaLinCommon.ManagedEnums

Namespace MessagingService.Notifications
    ''' <summary>
    ''' Opaque brushes for Error, Warning and Ok. None and any unlisted value return Nothing, so the
    ''' target gets no brush.
    ''' </summary>
    Public Class TEMPEnumToBrushConvertForNot
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object _
            Implements IValueConverter.Convert
            Dim returnVal As Object
            Dim ids As NotificationMessageGrade = CType(value, NotificationMessageGrade)
            Select Case ids
                Case NotificationMessageGrade.None
                    returnVal = Nothing
                    Exit Select
                Case NotificationMessageGrade.Error
                    ' An alpha of 255 makes the colour fully opaque. The same holds for the two
                    ' other brushes.
                    returnVal = New SolidColorBrush(Color.FromArgb(255, 255, 50, 50))
                    Exit Select
                Case NotificationMessageGrade.Warning
                    returnVal = New SolidColorBrush(Color.FromArgb(255, 213, 255, 63))
                    Exit Select
                Case NotificationMessageGrade.Ok
                    returnVal = New SolidColorBrush(Color.FromArgb(255, 50, 255, 50))
                    Exit Select
                Case Else
                    returnVal = Nothing
                    Exit Select
            End Select
            Return returnVal
        End Function

        ''' <summary>
        ''' Always returns Nothing, so a two-way binding writes Nothing back to its source.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object _
            Implements IValueConverter.ConvertBack
            Return Nothing
        End Function
    End Class
End Namespace
