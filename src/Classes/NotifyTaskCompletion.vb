Imports System.Runtime.CompilerServices

Namespace Classes
''' <summary>
''' Properties read the task's live state, and change notifications are raised once when it
''' finishes. The task must not be Nothing, because the constructor dereferences it.
''' </summary>
Public NotInheritable Class NotifyTaskCompletion(Of TResult)
    Inherits ViewModelBase

#Region "Fields & Properties"
    Private _task As Task(Of TResult)
    Private _taskCompletion As Task
#End Region

    Public Sub New(task As Task(Of TResult))
        Me.Task = task
        ' A task that has already finished raises no notifications, since bindings read its final
        ' values on first access. Awaiting TaskCompletion then rethrows a fault, while a watched
        ' task's fault is swallowed.
        If Not task.IsCompleted Then
            Me.TaskCompletion = WatchTaskAsync(task)
        Else
            Me.TaskCompletion = task
        End If
    End Sub

    Public Property Task As Task(Of TResult)
        Get
            Return _task
        End Get
        Private Set(value As Task(Of TResult))
            _task = value
        End Set
    End Property

    Public Property TaskCompletion As Task
        Get
            Return _taskCompletion
        End Get
        Private Set(value As Task)
            _taskCompletion = value
        End Set
    End Property

    Public ReadOnly Property Result As TResult
        Get
            ' Returns Nothing or the default value until the task succeeds, so reading it never
            ' blocks or throws on a running, faulted or canceled task.
            Return If((Task.Status <> TaskStatus.RanToCompletion), _
                      Nothing, Task.Result)
        End Get
    End Property
    Public ReadOnly Property Status As TaskStatus
        Get
            Return Me.Task.Status
        End Get
    End Property
    Public ReadOnly Property IsCompleted As Boolean
        Get
            Return Me.Task.IsCompleted
        End Get
    End Property
    Public ReadOnly Property IsNotCompleted As Boolean
        Get
            Return Not Me.Task.IsCompleted
        End Get
    End Property
    Public ReadOnly Property IsSuccessfullyCompleted As Boolean
        Get
            Return Me.Task.Status = TaskStatus.RanToCompletion
        End Get
    End Property
    Public ReadOnly Property IsCanceled As Boolean
        Get
            Return Me.Task.IsCanceled
        End Get
    End Property
    Public ReadOnly Property IsFaulted As Boolean
        Get
            Return Me.Task.IsFaulted
        End Get
    End Property
    Public ReadOnly Property Exception As AggregateException
        Get
            Return Me.Task.Exception
        End Get
    End Property
    Public ReadOnly Property InnerException As Exception
        Get
            ' Only the first inner exception is surfaced. Both this and ErrorMessage are Nothing
            ' unless the task faulted.
            Return If(Me.Exception Is Nothing, Nothing, Me.Exception.InnerException)
        End Get
    End Property
    Public ReadOnly Property ErrorMessage As String
        Get
            Return If(Me.InnerException Is Nothing, Nothing, Me.InnerException.Message)
        End Get
    End Property

    Private Async Function WatchTaskAsync(task As Task) As Task
        'The Async keyword was used because we didn't want to halt program execution. 
        'The task completes and we continue on with the application. And then when the task eventually does completed we see that the 
        'object get populated with all the new information that was retrieved way back in the web service. Well when that happens 
        '...with the above code as it is...nothing will ever happen. That means that the object will never change. So with all the 
        'information that is returned nothing will ever happen. So we have to use the Await keyword. This allows us to detect when our 
        'web service has finished retrieving its information.

        ' Since this Task does not return a result, we pass it into a void method which 
        ' (async await) only looks for certain status information from the Task object, and 
        ' raises the appropriate property change events on the parent object
        Try
            ' The fault is swallowed here because it is exposed through Exception and
            ' ErrorMessage. The continuation resumes on the captured context, so construction on
            ' the UI thread raises notifications there.
            Await task
        Catch ex As Exception
        End Try

        ' These names must match the property names exactly. Only the outcome group is raised, so
        ' a canceled task raises Status, IsCompleted, IsNotCompleted and IsCanceled.
        Dim propertyNames As String() = {"Status", "IsCompleted", "IsNotCompleted"}
        For Each name In propertyNames
            NotifyPropertyChanged(name)
        Next

        If task.IsCanceled Then
            NotifyPropertyChanged("IsCanceled")
        ElseIf task.IsFaulted Then
            For Each name In New String() {"IsFaulted", "Exception", "InnerException", "ErrorMessage"}
                NotifyPropertyChanged(name)
            Next
        Else
            For Each name In New String() {"IsSuccessfullyCompleted", "Result"}
                NotifyPropertyChanged(name)
            Next
        End If
    End Function

End Class
End Namespace
