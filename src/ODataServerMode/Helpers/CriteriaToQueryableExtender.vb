' Turns a criteria operator into a LINQ Select projection through a supplied converter, applied
' either to an existing query or to a single object. EvaluateOnInstance wraps the object in a
' one-element query and reads the first projected value.
Imports System.Linq.Expressions
Imports DevExpress.Data.Linq
Imports DevExpress.Data.Filtering

Namespace ODataServerMode.Helpers
Public Module CriteriaToQueryableExtender
    Public Function MakeSelect(ByVal src As IQueryable, ByVal converter As ICriteriaToExpressionConverter, ByVal subj As CriteriaOperator) As IQueryable
        Dim pe = Expression.Parameter(src.ElementType, "")
        Dim ex = converter.Convert(pe, subj)

        Dim lex = Expression.Lambda(ex, pe)
        ' The result element type comes from the converted body's type, so the query yields
        ' whatever type the converter produced.
        Dim mce = Expression.[Call](GetType(Queryable), "Select", New Type() {src.ElementType, lex.Body.Type}, New Expression() {src.Expression, Expression.Quote(lex)})

        Return src.Provider.CreateQuery(mce)
    End Function

    Public Function EvaluateOnInstance(ByVal converter As ICriteriaToExpressionConverter, ByVal instanceType As Type, ByVal instance As Object, ByVal subj As CriteriaOperator) As Object
        If instance Is Nothing Then
            Return Nothing
        End If
        Try
            ' An array typed by instanceType makes AsQueryable return a query whose ElementType is
            ' instanceType, which the parameter in MakeSelect is built from.
            Dim arr = DirectCast(Activator.CreateInstance(instanceType.MakeArrayType(), 1), System.Collections.IList)
            arr(0) = instance

            Dim en = MakeSelect(arr.AsQueryable(), converter, subj).GetEnumerator()

            If en.MoveNext() Then
                Return en.Current
            End If
        Catch ex As Exception
        End Try

        ' A Nothing instance returns early, and any exception from conversion or evaluation is
        ' swallowed and also ends up returning Nothing.
        Return Nothing
    End Function
End Module
End Namespace
