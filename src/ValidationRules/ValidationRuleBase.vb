' Gives WPF validation rules a shared Message, which NumericTextValidationRule returns as its
' error content.
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls

Namespace ValidationRules

    Public MustInherit Class ValidationRuleBase
        Inherits ValidationRule
        Property Message As String

    End Class

End Namespace
