' Stores a localization category string on any element through an attached dependency property.
' LocalizationExtension.FindCategory reads it while walking up the logical tree. An element with
' no category set returns Nothing, so the walk moves on to its parent.
Imports System.Windows
Imports System.Windows.Controls

Namespace Localization
    Public Class LocalizationHelper
        Shared Sub New()
            LocalizationCategoryProperty = DependencyProperty.RegisterAttached("LocalizationCategory", GetType(String),
                GetType(UserControl)).AddOwner(GetType(Window))
        End Sub

        Public Shared Property LocalizationCategoryProperty() As DependencyProperty

        Public Shared Sub SetLocalizationCategory(element As DependencyObject, value As String)
            element.SetValue(LocalizationCategoryProperty, value)
        End Sub

        Public Shared Function GetLocalizationCategory(element As DependencyObject) As String
            Return DirectCast(element.GetValue(LocalizationCategoryProperty), String)
        End Function
    End Class
End Namespace
