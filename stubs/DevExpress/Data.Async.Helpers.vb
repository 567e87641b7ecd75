' Stand-in for DevExpress.Data.Async.Helpers (the DevExpress data library), which is not served: the
' proxy rows an asynchronous server-mode grid hands out, kept plain.
Namespace DevExpress.Data.Async.Helpers
    ''' <summary>
    ''' A read-only view of a row loaded on another thread; OriginalRow is the row itself.
    ''' </summary>
    Public Class ReadonlyThreadSafeProxyForObjectFromAnotherThread
        Public ReadOnly Property OriginalRow As Object
    End Class
End Namespace
