' Closes the generic BooleanToValuesConverter over Object, giving a non-generic type that XAML can
' create.
Namespace Converters
    Public Class BooleanToObjectConverter
        Inherits BooleanToValuesConverter(Of Object)
    End Class
End Namespace
