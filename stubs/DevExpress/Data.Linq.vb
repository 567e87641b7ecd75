' Stand-in for DevExpress.Data.Linq (the DevExpress data library), which is not served: turns filter
' criteria into a LINQ expression over a row parameter, so that a query provider (LINQ to objects,
' the OData client) runs them.
Imports System.Linq.Expressions
Imports DevExpress.Data.Filtering

Namespace DevExpress.Data.Linq
    Public Interface ICriteriaToExpressionConverter
        Function Convert(ByVal thisExpression As ParameterExpression, ByVal op As CriteriaOperator) As Expression
    End Interface

    ''' <summary>
    ''' Builds expressions a remote query provider can translate: comparisons, And/Or/Not, null
    ''' tests, String.Contains and the date parts of a date.
    ''' </summary>
    Public Class CriteriaToExpressionConverter
        Implements ICriteriaToExpressionConverter

        Public Function Convert(ByVal thisExpression As ParameterExpression, ByVal op As CriteriaOperator) As Expression Implements ICriteriaToExpressionConverter.Convert
            If op Is Nothing Then Return Expression.Constant(True)
            Return op.Accept(New Builder(thisExpression))
        End Function

        Private Class Builder
            Implements IClientCriteriaVisitor(Of Expression)

            Private ReadOnly _this As ParameterExpression

            Public Sub New(ByVal thisExpression As ParameterExpression)
                Me._this = thisExpression
            End Sub

            Private Function Build(ByVal op As CriteriaOperator) As Expression
                Return op.Accept(Me)
            End Function

            Private Shared Function IsNullConstant(ByVal e As Expression) As Boolean
                Return TypeOf e Is ConstantExpression AndAlso DirectCast(e, ConstantExpression).Value Is Nothing
            End Function

            Private Shared Function CanBeNull(ByVal t As Type) As Boolean
                Return Not t.IsValueType OrElse Nullable.GetUnderlyingType(t) IsNot Nothing
            End Function

            ''' <summary>
            ''' Brings both sides to one type: a null constant takes the other side's type (made
            ''' nullable where needed), a value and its nullable form meet as nullable, and otherwise
            ''' a constant takes the type of the other side.
            ''' </summary>
            Private Shared Sub Unify(ByRef left As Expression, ByRef right As Expression)
                If left.Type = right.Type Then Return
                If IsNullConstant(right) Then
                    If Not CanBeNull(left.Type) Then left = Expression.Convert(left, GetType(Nullable(Of )).MakeGenericType(left.Type))
                    right = Expression.Constant(Nothing, left.Type)
                ElseIf IsNullConstant(left) Then
                    Unify(right, left)
                ElseIf Nullable.GetUnderlyingType(left.Type) = right.Type Then
                    right = Expression.Convert(right, left.Type)
                ElseIf Nullable.GetUnderlyingType(right.Type) = left.Type Then
                    left = Expression.Convert(left, right.Type)
                ElseIf TypeOf left Is ConstantExpression Then
                    left = Expression.Convert(left, right.Type)
                Else
                    right = Expression.Convert(right, left.Type)
                End If
            End Sub

            Private Shared Function NullTest(ByVal operand As Expression) As Expression
                Dim nothingValue As Expression = Expression.Constant(Nothing)
                Unify(operand, nothingValue)
                Return Expression.Equal(operand, nothingValue)
            End Function

            ''' <summary>
            ''' A member of the value of a date, through Value where the date is nullable.
            ''' </summary>
            Private Shared Function DatePart(ByVal operand As Expression, ByVal name As String) As Expression
                If Nullable.GetUnderlyingType(operand.Type) IsNot Nothing Then operand = Expression.Property(operand, "Value")
                Return Expression.Property(operand, name)
            End Function

            Public Function Visit(ByVal theOperator As BinaryOperator) As Expression Implements ICriteriaVisitor(Of Expression).Visit
                Dim left = Build(theOperator.LeftOperand)
                Dim right = Build(theOperator.RightOperand)
                Unify(left, right)
                If left.Type = GetType(String) AndAlso theOperator.OperatorType <> BinaryOperatorType.Equal AndAlso theOperator.OperatorType <> BinaryOperatorType.NotEqual Then
                    ' Strings are ordered through String.Compare(left, right) against 0.
                    left = Expression.Call(GetType(String).GetMethod("Compare", {GetType(String), GetType(String)}), left, right)
                    right = Expression.Constant(0)
                End If
                Select Case theOperator.OperatorType
                    Case BinaryOperatorType.Equal
                        Return Expression.Equal(left, right)
                    Case BinaryOperatorType.NotEqual
                        Return Expression.NotEqual(left, right)
                    Case BinaryOperatorType.Greater
                        Return Expression.GreaterThan(left, right)
                    Case BinaryOperatorType.GreaterOrEqual
                        Return Expression.GreaterThanOrEqual(left, right)
                    Case BinaryOperatorType.Less
                        Return Expression.LessThan(left, right)
                    Case Else
                        ' Every other operator type, arithmetic ones and Like included, falls
                        ' through to LessThanOrEqual here, whereas the DevExpress converter builds
                        ' the matching operation for each.
                        Return Expression.LessThanOrEqual(left, right)
                End Select
            End Function

            Public Function Visit(ByVal theOperator As UnaryOperator) As Expression Implements ICriteriaVisitor(Of Expression).Visit
                Dim operand = Build(theOperator.Operand)
                If theOperator.OperatorType = UnaryOperatorType.IsNull Then Return NullTest(operand)
                ' Every unary type other than IsNull becomes a logical Not here, Minus and Plus
                ' included, whereas DevExpress negates Minus arithmetically.
                Return Expression.Not(operand)
            End Function

            ''' <summary>
            ''' An empty group is true.
            ''' </summary>
            Public Function Visit(ByVal theOperator As GroupOperator) As Expression Implements ICriteriaVisitor(Of Expression).Visit
                Dim parts = theOperator.Operands.Where(Function(o) o IsNot Nothing).Select(AddressOf Build).ToList()
                If parts.Count = 0 Then Return Expression.Constant(True)
                If theOperator.OperatorType = GroupOperatorType.And Then Return parts.Aggregate(AddressOf Expression.AndAlso)
                Return parts.Aggregate(AddressOf Expression.OrElse)
            End Function

            Public Function Visit(ByVal theOperator As FunctionOperator) As Expression Implements ICriteriaVisitor(Of Expression).Visit
                Dim operands = theOperator.Operands.Select(AddressOf Build).ToList()
                Select Case theOperator.OperatorType
                    Case FunctionOperatorType.IsNull
                        If operands.Count <> 1 Then Throw New NotSupportedException("IsNull takes one operand here.")
                        Return NullTest(operands(0))
                    Case FunctionOperatorType.IsNullOrEmpty
                        Return Expression.OrElse(Expression.Equal(operands(0), Expression.Constant(Nothing, GetType(String))), Expression.Equal(operands(0), Expression.Constant(String.Empty)))
                    Case FunctionOperatorType.Contains
                        Dim text = operands(1)
                        If text.Type <> GetType(String) Then text = Expression.Call(text, text.Type.GetMethod("ToString", Type.EmptyTypes))
                        Return Expression.Call(operands(0), GetType(String).GetMethod("Contains", {GetType(String)}), text)
                    Case FunctionOperatorType.GetDate
                        Return DatePart(operands(0), "Date")
                    Case FunctionOperatorType.GetYear
                        Return DatePart(operands(0), "Year")
                    Case FunctionOperatorType.GetMonth
                        Return DatePart(operands(0), "Month")
                    Case Else
                        ' Every function type not listed above, such as GetHour or Now, reads the
                        ' Day of its first operand here instead of being converted as DevExpress
                        ' converts it.
                        Return DatePart(operands(0), "Day")
                End Select
            End Function

            ''' <summary>
            ''' A null value is an Object constant until a comparison gives it a type.
            ''' </summary>
            Public Function Visit(ByVal theOperand As OperandValue) As Expression Implements ICriteriaVisitor(Of Expression).Visit
                Return Expression.Constant(theOperand.Value)
            End Function

            Public Function Visit(ByVal theOperand As OperandProperty) As Expression Implements IClientCriteriaVisitor(Of Expression).Visit
                Dim result As Expression = Me._this
                For Each part In theOperand.PropertyName.Split("."c)
                    result = Expression.PropertyOrField(result, part)
                Next
                Return result
            End Function
        End Class
    End Class

    ''' <summary>
    ''' The converter used to evaluate criteria on rows already in memory.
    ''' </summary>
    Public Class CriteriaToExpressionConverterForObjects
        Inherits CriteriaToExpressionConverter
    End Class
End Namespace
