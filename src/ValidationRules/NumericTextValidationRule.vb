' WPF validation rule that accepts text made only of ASCII digits, optionally with a leading minus
' sign, and optionally empty input. A failed check carries the base class Message as its error
' content.
Imports System.Windows.Controls
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace ValidationRules

    Public Class NumericTextValidationRule
        Inherits ValidationRuleBase

        Public Property AllowNegative As Boolean = False
        Public Property AllowEmpty As Boolean = True
        Public Property Mode As NumericMode = NumericMode.Integral

        Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult
            ' A value that is not a string becomes Nothing and so counts as empty.
            Dim str_value As String = TryCast(value, String)
            Dim empty_check As Boolean = String.IsNullOrEmpty(str_value)

            Dim result As ValidationResult

            Select Case Mode
                Case NumericMode.Integral
                    ' \z anchors at the very end, so a trailing newline fails. For example "-5"
                    ' passes only with AllowNegative, and "" passes only with AllowEmpty.
                    ' If(str_value, "") keeps Nothing away from Regex.IsMatch.
                    result = New ValidationResult((AllowEmpty AndAlso empty_check) OrElse (Regex.IsMatch(If(str_value, ""), If(AllowNegative, "^\-?[0-9]+\z", "^[0-9]+\z"))), Message)

                Case NumericMode.FloatingPoint
                    Throw New NotImplementedException()

                Case NumericMode.Scientific
                    Throw New NotImplementedException()

                Case Else
                    Throw New InvalidOperationException("Mode is invalid")
            End Select

            Return result
        End Function

        Public Enum NumericMode As Integer
            Integral
            FloatingPoint
            Scientific
        End Enum
    End Class
End Namespace
