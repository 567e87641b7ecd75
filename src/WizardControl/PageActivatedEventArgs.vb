' Carries a single integer page index as event data, stored in a backing field.
Namespace WizardControl
Public Class PageActivatedEventArgs
    Inherits EventArgs

Public Property PageIndex() As Integer
    Get
        Return m_PageIndex
    End Get
    Set(value As Integer)
        m_PageIndex = Value
    End Set
End Property
    Private m_PageIndex As Integer

End Class
End Namespace
