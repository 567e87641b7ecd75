' Picks the data template for an extra field from its view model's Type. Text gets
' TextBoxTemplate, YesNo gets CheckBoxTemplate, Popup gets ComboBoxTemplate, and any other type
' gets TextBoxTemplate.
Imports System.Windows.Controls
Imports System.Windows

Namespace Controls.ExtraField.Classes
    Public Class ExtraFieldTemplateSelector
        Inherits DataTemplateSelector

        Public Sub New()

        End Sub

        Property CheckBoxTemplate As DataTemplate
        Property TextBoxTemplate As DataTemplate
        Property ComboBoxTemplate As DataTemplate

        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
            ' A null item gets the text box template, the same fallback as an unlisted Type.
            If item Is Nothing Then
                Return TextBoxTemplate
            End If
            ' Any item that is not null must be an ExtraFieldViewModel, or CType throws
            ' InvalidCastException.
            Dim type As EvvaLinCommon.ManagedEnums.ExtraFieldType = CType(item, IxbeDor.Classes.ExtraFieldViewModel).Type
            Select Case type
                Case EvvaLinCommon.ManagedEnums.ExtraFieldType.Text
                    Return TextBoxTemplate
                Case EvvaLinCommon.ManagedEnums.ExtraFieldType.YesNo
                    Return CheckBoxTemplate
                Case EvvaLinCommon.ManagedEnums.ExtraFieldType.Popup
                    Return ComboBoxTemplate
                Case Else
                    Return TextBoxTemplate
            End Select
        End Function
    End Class
End Namespace
