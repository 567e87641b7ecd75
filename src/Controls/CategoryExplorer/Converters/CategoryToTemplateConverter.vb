Imports System.Globalization
Imports System.Windows.Data

Namespace Controls.CategoryExplorer.Converters
Public Class CategoryToTemplateConverter
    Implements IMultiValueConverter

    ''' <summary>
    ''' values(0) must be the CategoryExplorer and values(1) the category; anything else, such as an
    ''' unset value, gives Nothing. Returns the category's empty template only when the category has
    ''' no children and a template is registered for its Guid, otherwise Nothing.
    ''' </summary>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim parentControl As CategoryExplorer = TryCast(values(0), CategoryExplorer)
        Dim category As Interfaces.ICategory = TryCast(values(1), Interfaces.ICategory)

        If category Is Nothing OrElse parentControl Is Nothing OrElse category.Children.Count > 0 OrElse Not parentControl.EmptyTemplateLookup.ContainsKey(category.Guid) Then
            Return Nothing
        End If

        Return parentControl.EmptyTemplateLookup(category.Guid)
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
