' Empty code-behind class for the DialogText template; it declares no members here.
Namespace Services.WindowService.Templates

    Public Class DialogText

    End Class

End Namespace
