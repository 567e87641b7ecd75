' Groups the window service enumerations in a container class. DialogResult values are single
' bits, so DialogButtons members combine them. For example, OkCancel is 1 Or 2, which is 3.
Namespace Services.WindowService

    Public NotInheritable Class Enums

        ''' <summary>
        ''' A private constructor means the class is never instantiated and only holds the nested
        ''' enums.
        ''' </summary>
        Private Sub New()

        End Sub

        Public Enum DialogResult
            None = 0
            Ok = 1 << 0
            Cancel = 1 << 1
            Yes = 1 << 2
            No = 1 << 3
            Save = 1 << 4
            Close = 1 << 5
        End Enum

        Public Enum DialogButtons
            Ok = DialogResult.Ok
            OkCancel = DialogResult.Ok Or DialogResult.Cancel
            YesNo = DialogResult.Yes Or DialogResult.No
            YesNoCancel = DialogResult.Yes Or DialogResult.No Or DialogResult.Cancel
            SaveCancel = DialogResult.Save Or DialogResult.Cancel
        End Enum

        Public Enum InputBoxType As Integer
            SingleLine = 1 << 0
            MultiLine = 1 << 1
            ''' <summary>
            ''' 3 equals SingleLine Or MultiLine, so Masked shares both of those bits.
            ''' </summary>
            Masked = 3
        End Enum

        Friend Enum ContainerType
            Dialog
            Modal
            Window
        End Enum

    End Class

End Namespace
