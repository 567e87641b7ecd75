' Holds one wizard button's state: enabled flag, visibility and caption content, each set through
' the base SetProperty with its property name. It also carries an ActionExecuted event. Wizard
' raises that event before moving, cancelling or finishing, so handlers can veto through
' CancelEventArgs.
Imports System.ComponentModel


Namespace WizardControl

Public Class WizardAction
    Inherits ViewModelBase

    ''' <summary>
    ''' Both flags start True, so a new action is enabled and visible until changed.
    ''' </summary>
    Private _isEnabled As Boolean = True
    Public Property IsEnabled As Boolean
        Get
            Return _isEnabled
        End Get
        Set(value As Boolean)
            SetProperty(_isEnabled, value, "IsEnabled")
        End Set
    End Property

    Private _isVisible As Boolean = True
    Public Property IsVisible As Boolean
        Get
            Return _isVisible
        End Get
        Set(value As Boolean)
            SetProperty(_isVisible, value, "IsVisible")
        End Set
    End Property

    Private _content As Object
    Public Property Content As Object
        Get
            Return _content
        End Get
        Set(value As Object)
            SetProperty(_content, value, "Content")
        End Set
    End Property

    Public Delegate Sub ActionExecutedEventHandler(sender As Object, e As CancelEventArgs)
    Public Event ActionExecuted As ActionExecutedEventHandler

    Public Sub New(content As Object)
        Me.Content = content
    End Sub

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached. Handlers run synchronously, so the
    ''' caller can read e.Cancel once this returns.
    ''' </summary>
    Public Sub RaiseActionExecuted(sender As Object, e As CancelEventArgs)
        RaiseEvent ActionExecuted(sender, e)
    End Sub
End Class

End Namespace
