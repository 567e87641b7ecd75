''' <summary>
''' Application class of the example; its code-behind adds no members.
''' </summary>
Class Application
End Class
