' Stand-in for DevExpress filter criteria (DevExpress.Data.Filtering): the grid files' part. The
' criteria classes are written in full in Data.Filtering.vb; here they are only declared, with the
' enum members the grid files use.
Namespace DevExpress.Data.Filtering
    Partial Public MustInherit Class CriteriaOperator
    End Class

    Partial Public Class GroupOperator
        Inherits CriteriaOperator
    End Class

    Partial Public Class FunctionOperator
        Inherits CriteriaOperator
    End Class

    Partial Public Class OperandProperty
        Inherits CriteriaOperator
    End Class

    Partial Public Class OperandValue
        Inherits CriteriaOperator
    End Class

    Public Enum GroupOperatorType
        [Or]
    End Enum

    Public Enum FunctionOperatorType
        Contains
    End Enum

    ''' <summary>
    ''' How searched text is matched.
    ''' </summary>
    Public Enum FilterCondition
        Contains
    End Enum
End Namespace

Namespace DevExpress.Data.Filtering.Helpers
    Public Enum ClauseType
        Equals
        DoesNotEqual
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
        Contains
    End Enum
End Namespace
