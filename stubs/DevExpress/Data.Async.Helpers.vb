' Stand-in for DevExpress.Data.Async.Helpers (the DevExpress data library), which is not served: the
' placeholder and proxy rows an asynchronous server-mode grid hands out, kept plain.
Namespace DevExpress.Data.Async.Helpers
    ''' <summary>
    ''' Stands for a row that is still being loaded.
    ''' </summary>
    Partial Public Class NotLoadedObject
    End Class

    ''' <summary>
    ''' A read-only view of a row loaded on another thread; OriginalRow is the row itself.
    ''' </summary>
    Partial Public Class ReadonlyThreadSafeProxyForObjectFromAnotherThread
        Public Sub New(ByVal originalRow As Object)
            Me.OriginalRow = originalRow
        End Sub

        Public ReadOnly Property OriginalRow As Object
    End Class
End Namespace
