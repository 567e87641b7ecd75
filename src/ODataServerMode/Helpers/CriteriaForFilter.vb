' Rewrites a filter criteria tree before it reaches a server-mode query. It expands comparisons on
' GetDate(x) into year, month and day comparisons, and it strips GetDate where a null test
' surrounds it. Prepare starts a fresh visitor for each call. The three Visit overrides intercept
' binary, function and unary nodes and leave every other node to the base visitor. The inIsNull
' counter is the only shared state: the null-test visits raise it while their operands are
' processed, and the GetDate branch of the function visit reads it. Rewritten date comparisons go
' back through Process, so their inner operands get the same treatment.
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers

Namespace ODataServerMode.Helpers
Public Class CriteriaForFilter
    Inherits ClientCriteriaVisitorBase

    ''' <summary>
    ''' Each call creates a new instance, so inIsNull starts at zero and no state carries over from
    ''' an earlier call.
    ''' </summary>
    Friend Shared Function Prepare(ByVal criteria As CriteriaOperator) As CriteriaOperator
        Return New CriteriaForFilter().Process(criteria)
    End Function

    ''' <summary>
    ''' This is the depth of the null tests enclosing the current node. Every increment is paired
    ''' with a decrement in a Finally block, so the count returns to its earlier value even when
    ''' processing an operand throws.
    ''' </summary>
    Private inIsNull As Integer = 0

    Protected Overrides Function Visit(ByVal theOperator As BinaryOperator) As Object
        ' The rest of the method works on fixedTheOperator, including the fallback to the base
        ' visitor.
        Dim fixedTheOperator = Global.DevExpress.Data.Helpers.ServerModeCommonParameters.FixServerModeEtcValue(theOperator)
        Dim op1 As CriteriaOperator = fixedTheOperator.LeftOperand, op2 As CriteriaOperator = fixedTheOperator.RightOperand
        If fixedTheOperator.OperatorType = BinaryOperatorType.Equal OrElse fixedTheOperator.OperatorType = BinaryOperatorType.NotEqual Then
            ' A comparison with a null constant, such as GetDate(x) = Nothing, is rebuilt with its
            ' operands processed under the raised counter. GetDate(x) therefore becomes x, and the
            ' date expansion below is never applied to it.
            If (TypeOf op1 Is OperandValue AndAlso DirectCast(op1, OperandValue).Value Is Nothing) OrElse (TypeOf op2 Is OperandValue AndAlso DirectCast(op2, OperandValue).Value Is Nothing) Then
                inIsNull += 1

                Try
                    Return New BinaryOperator(Process(op1), Process(op2), fixedTheOperator.OperatorType)
                Finally
                    inIsNull -= 1
                End Try
            End If
        End If

        Dim resultOP1 = Process(op1)
        Dim resultOP2 = Process(op2)
        ' GetDate may stand on either side. The second try passes the operands swapped and the
        ' ordering mirrored, so a constant on the left keeps the comparison's direction.
        Dim newCriteria = CheckGetDateFunction(fixedTheOperator.OperatorType, resultOP1, resultOP2)
        ' For #2020-05-10# < GetDate(x), the first try fails because the left side is not GetDate.
        ' The second call then gets GetDate(x), the constant and Greater. Equal and NotEqual match
        ' no case and pass through unchanged, since swapping their sides keeps their meaning.
        If Object.ReferenceEquals(newCriteria, Nothing) Then
            Dim mirrored = fixedTheOperator.OperatorType
            Select Case mirrored
                Case BinaryOperatorType.Greater : mirrored = BinaryOperatorType.Less
                Case BinaryOperatorType.GreaterOrEqual : mirrored = BinaryOperatorType.LessOrEqual
                Case BinaryOperatorType.Less : mirrored = BinaryOperatorType.Greater
                Case BinaryOperatorType.LessOrEqual : mirrored = BinaryOperatorType.GreaterOrEqual
            End Select
            newCriteria = CheckGetDateFunction(mirrored, resultOP2, resultOP1)
        End If

        If Object.ReferenceEquals(newCriteria, Nothing) Then
            ' This is reached when neither side is a GetDate call, or when the other side is a
            ' constant that is not a DateTime.
            Return MyBase.Visit(fixedTheOperator)
        Else
            Return newCriteria
        End If
    End Function

    Protected Overrides Function Visit(ByVal theOperator As FunctionOperator) As Object
        ' IsNullOrEmpty is treated the same as IsNull, so GetDate is stripped inside both.
        If theOperator.OperatorType = FunctionOperatorType.IsNull OrElse theOperator.OperatorType = FunctionOperatorType.IsNullOrEmpty Then
            inIsNull += 1

            Try
                Dim ops = New CriteriaOperatorCollection()

                For Each op As CriteriaOperator In theOperator.Operands
                    ops.Add(Process(op))
                Next

                Return New FunctionOperator(theOperator.OperatorType, ops)
            Finally
                inIsNull -= 1
            End Try
        Else
            ' Inside a null test, GetDate(x) is replaced by x itself, returned without further
            ' processing. A GetDate call with no operands becomes Nothing.
            If theOperator.OperatorType = FunctionOperatorType.GetDate AndAlso inIsNull > 0 Then
                Return If(theOperator.Operands.Count = 0, Nothing, theOperator.Operands(0))
            End If
            Return MyBase.Visit(theOperator)
        End If
    End Function

    Protected Overrides Function Visit(ByVal theOperator As UnaryOperator) As Object
        ' Every other unary operator, such as Not, is left to the base visitor without touching
        ' the counter.
        If theOperator.OperatorType = UnaryOperatorType.IsNull Then
            inIsNull += 1

            Try
                Return New UnaryOperator(theOperator.OperatorType, Process(theOperator.Operand))
            Finally
                inIsNull -= 1
            End Try
        Else
            Return MyBase.Visit(theOperator)
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing unless leftResult is a GetDate call. An ordering compares the year, then the
    ''' month, then the day, and only the day part keeps the original operator. Equal to year Y,
    ''' month M and day D gives GetYear(x) = Y And GetMonth(x) = M And GetDay(x) = D.
    ''' </summary>
    Private Function CheckGetDateFunction(ByVal originalOperatorType As BinaryOperatorType, ByVal leftResult As CriteriaOperator, ByVal rightResult As CriteriaOperator) As CriteriaOperator
        Dim result As CriteriaOperator = Nothing
        If TypeOf leftResult Is FunctionOperator Then
            Dim operatorType As BinaryOperatorType
            ' For orderings, operatorType becomes the OrEqual form and strictType the strict form.
            ' For Equal, NotEqual and every other operator, both keep the original operator, which
            ' makes them equal and selects the single-group branch.
            Dim strictType As BinaryOperatorType = originalOperatorType
            Select Case originalOperatorType
                Case BinaryOperatorType.Greater, BinaryOperatorType.GreaterOrEqual
                    operatorType = BinaryOperatorType.GreaterOrEqual
                    strictType = BinaryOperatorType.Greater
                Case BinaryOperatorType.Less, BinaryOperatorType.LessOrEqual
                    operatorType = BinaryOperatorType.LessOrEqual
                    strictType = BinaryOperatorType.Less
                Case Else
                    operatorType = originalOperatorType
            End Select

            Dim fo As FunctionOperator = DirectCast(leftResult, FunctionOperator)
            ' The rewritten tree is passed through Process, so fo.Operands(0) and the right side
            ' are visited as well, including any GetDate nested inside them.
            If fo.OperatorType = FunctionOperatorType.GetDate Then
                ' Two dates differ when any one part differs, so NotEqual joins the parts with Or;
                ' Equal needs all three parts to match and uses And.
                Dim groupOperator As GroupOperatorType = If(originalOperatorType = BinaryOperatorType.NotEqual, GroupOperatorType.Or, GroupOperatorType.And)
                ' A constant that is not a DateTime, such as a string or Nothing, leaves result as
                ' Nothing.
                If TypeOf rightResult Is OperandValue Then
                    If TypeOf DirectCast(rightResult, OperandValue).Value Is DateTime Then
                        ' For GetDate(x) < #2020-05-10#, v supplies 2020, 5 and 10, giving
                        ' (GetYear(x) <= 2020 And GetMonth(x) <= 5 And GetDay(x) < 10) Or
                        ' (GetYear(x) <= 2020 And GetMonth(x) < 5) Or GetYear(x) < 2020.
                        Dim v = CDate(DirectCast(rightResult, OperandValue).Value)
                        ' Greater, Less and their OrEqual forms take the three-way Or below. For
                        ' Greater this is (year >= Y And month >= M And day > D) Or (year >= Y And
                        ' month > M) Or year > Y; GreaterOrEqual has day >= D.
                        If operatorType = strictType Then
                            ' = <>
                            result = Process(New GroupOperator(groupOperator, New CriteriaOperator() {New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New OperandValue(v.Year), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New OperandValue(v.Month), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetDay, fo.Operands(0)), New OperandValue(v.Day), originalOperatorType)}))
                        Else
                            ' > >= < <=
                            result = Process(CriteriaOperator.Or(CriteriaOperator.And(New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New OperandValue(v.Year), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New OperandValue(v.Month), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetDay, fo.Operands(0)), New OperandValue(v.Day), originalOperatorType)), CriteriaOperator.And(New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New OperandValue(v.Year), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New OperandValue(v.Month), strictType)), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New OperandValue(v.Year), strictType)))
                        End If
                    End If
                Else
                    ' When the right side is not a constant, for example another property b, each
                    ' part is compared with GetYear(b), GetMonth(b) and GetDay(b) instead of a
                    ' number, in the same layout as the constant case.
                    If operatorType = strictType Then
                        ' = <>
                        result = Process(New GroupOperator(groupOperator, New CriteriaOperator() {New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetYear, rightResult), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetMonth, rightResult), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetDay, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetDay, rightResult), originalOperatorType)}))
                    Else
                        ' > >= < <=
                        result = Process(CriteriaOperator.Or(CriteriaOperator.And(New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetYear, rightResult), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetMonth, rightResult), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetDay, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetDay, rightResult), originalOperatorType)), CriteriaOperator.And(New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetYear, rightResult), operatorType), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetMonth, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetMonth, rightResult), strictType)), New BinaryOperator(New FunctionOperator(FunctionOperatorType.GetYear, fo.Operands(0)), New FunctionOperator(FunctionOperatorType.GetYear, rightResult), strictType)))
                    End If
                End If
            End If
        End If
        ' Nothing tells the binary visit to try the swapped order, or in the end to fall back to
        ' the base visitor.
        Return result
    End Function
End Class
End Namespace
