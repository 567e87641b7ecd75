' Empty code-behind class for the ExpandableInputBox template; it declares no members here.
Namespace Services.WindowService.Templates

    Public Class ExpandableInputBox

    End Class

End Namespace
