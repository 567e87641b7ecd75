' Pads single-digit Int32 values with a leading zero so that picker fields show two digits; for
' example, 7 becomes "07".
Imports System.Globalization
Imports System.Windows.Data

Namespace Controls.DateTimePicker.Converters
Friend Class ZeroPaddingConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Values of 10 or more, and any value that is not an Int32, come back unchanged. For
        ' example, 12 stays the integer 12 rather than becoming a string.
        If TypeOf value Is Int32 AndAlso CType(value, Int32) < 10 Then
            Return String.Format("0{0}", value)
        End If
        Return value
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
