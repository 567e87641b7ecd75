Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' Powinien byc zimplementowany przez ViewModel odpowiedzialny za FrontEnd dla Grida oraz budowanie
    ''' source do treeView jesli chcemy go podpiać do GridControla.
    ''' </summary>
    Public Interface IODataServerModeFrontEndOwner
        ''' <summary>
        ''' Returns True once the owner is ready; implementers decide what readiness means.
        ''' </summary>
        Function IsReadyForTakeOff() As Boolean

        ''' <summary>
        ''' The type of the rows, or Nothing while it is unknown.
        ''' </summary>
        ReadOnly Property ElementType As Type

        ''' <summary>
        ''' The rows to serve.
        ''' </summary>
        ReadOnly Property Query As IQueryable

        ''' <summary>
        ''' The name of the row property that identifies a row.
        ''' </summary>
        ReadOnly Property KeyExpression As String

        ReadOnly Property DefaultSorting As String

        ''' <summary>
        ''' A filter always applied together with the grid's own.
        ''' </summary>
        ReadOnly Property FixedFilterCriteria As DevExpress.Data.Filtering.CriteriaOperator
    End Interface
End Namespace
