' Code-behind for the Notification XAML control; it adds no members.
Namespace Controls.Notifications
Public Class Notification
End Class
End Namespace
