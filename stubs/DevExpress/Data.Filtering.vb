' Stand-in for DevExpress.Data.Filtering (the DevExpress data library), which is not served: the
' filter-criteria classes the library names. Each criteria node holds its operands and hands itself
' to a visitor, so the library's criteria and LINQ code runs through them.
Namespace DevExpress.Data.Filtering
    Public Enum BinaryOperatorType
        Equal
        NotEqual
        Greater
        Less
        LessOrEqual
        GreaterOrEqual
    End Enum

    ''' <summary>
    ''' This enum holds only Not and IsNull. The library's UnaryOperatorType also has BitwiseNot,
    ''' Plus and Minus, so a member's number here need not match the library's.
    ''' </summary>
    Public Enum UnaryOperatorType
        [Not]
        IsNull
    End Enum

    ''' <summary>
    ''' How searched text is matched.
    ''' </summary>
    Public Enum FilterCondition
        Contains
    End Enum

    Public Enum GroupOperatorType
        [And]
        [Or]
    End Enum

    ''' <summary>
    ''' The library's FunctionOperatorType has many more functions, such as Iif, Trim and Len;
    ''' criteria using any other function cannot be built against this stub.
    ''' </summary>
    Public Enum FunctionOperatorType
        IsNull
        IsNullOrEmpty
        Contains
        GetDate
        GetYear
        GetMonth
        GetDay
    End Enum

    ''' <summary>
    ''' The aggregate a summary computes over the rows of a group.
    ''' </summary>
    Public Enum [Aggregate]
        ''' <summary>
        ''' This enum has no Exists or Single, which the library's Aggregate has, so the numbers of
        ''' the members shown need not match the library's.
        ''' </summary>
        Count
        Max
        Min
        Avg
        Sum
    End Enum

    Public Interface ICriteriaVisitor(Of T)
        Function Visit(ByVal theOperator As BinaryOperator) As T
        Function Visit(ByVal theOperator As UnaryOperator) As T
        Function Visit(ByVal theOperator As GroupOperator) As T
        Function Visit(ByVal theOperator As FunctionOperator) As T
        Function Visit(ByVal theOperand As OperandValue) As T
    End Interface

    ''' <summary>
    ''' A visitor that also understands property operands, which only a client can resolve.
    ''' </summary>
    Public Interface IClientCriteriaVisitor(Of T)
        Inherits ICriteriaVisitor(Of T)
        Overloads Function Visit(ByVal theOperand As OperandProperty) As T
    End Interface

    Public Class CriteriaOperatorCollection
        Inherits List(Of CriteriaOperator)

        Public Sub New()
        End Sub

        Public Sub New(ByVal operands As IEnumerable(Of CriteriaOperator))
            MyBase.New(operands)
        End Sub
    End Class

    Public MustInherit Class CriteriaOperator
        Public MustOverride Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T

        ''' <summary>
        ''' Reads a property name, bare or in brackets, with dots for nested properties. Nothing or
        ''' blank text gives Nothing. The stand-in reads no other criteria syntax.
        ''' </summary>
        Public Shared Function Parse(ByVal criteria As String) As CriteriaOperator
            If String.IsNullOrWhiteSpace(criteria) Then Return Nothing
            Dim name = criteria.Trim()
            If name.StartsWith("[") AndAlso name.EndsWith("]") Then name = name.Substring(1, name.Length - 2)
            ' Text such as [Age] > 5 throws NotSupportedException here; the library would parse it
            ' into a BinaryOperator. Here, [Address.City] gives an OperandProperty named
            ' Address.City.
            If name.Length = 0 OrElse Not name.All(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c) Then
                Throw New NotSupportedException("Only a property name can be parsed: " & criteria)
            End If
            Return New OperandProperty(name)
        End Function

        ''' <summary>
        ''' Joins the operands that are not Nothing with And: Nothing when none is left, the single
        ''' operand itself when one is left.
        ''' </summary>
        Public Shared Function [And](ByVal ParamArray operands As CriteriaOperator()) As CriteriaOperator
            Return Combine(GroupOperatorType.And, operands)
        End Function

        Public Shared Function [Or](ByVal ParamArray operands As CriteriaOperator()) As CriteriaOperator
            Return Combine(GroupOperatorType.Or, operands)
        End Function

        Private Shared Function Combine(ByVal type As GroupOperatorType, ByVal operands As IEnumerable(Of CriteriaOperator)) As CriteriaOperator
            Dim present = operands.Where(Function(o) o IsNot Nothing).ToList()
            If present.Count = 0 Then Return Nothing
            If present.Count = 1 Then Return present(0)
            Return New GroupOperator(type, present)
        End Function

        ''' <summary>
        ''' Only And is defined here; the library also defines Or on criteria, so criteria written
        ''' with Or as an operator do not compile against this stub.
        ''' </summary>
        Public Shared Operator And(ByVal left As CriteriaOperator, ByVal right As CriteriaOperator) As CriteriaOperator
            Return [And](left, right)
        End Operator
    End Class

    Public Class BinaryOperator
        Inherits CriteriaOperator

        Public Sub New(ByVal leftOperand As CriteriaOperator, ByVal rightOperand As CriteriaOperator, ByVal type As BinaryOperatorType)
            Me.LeftOperand = leftOperand
            Me.RightOperand = rightOperand
            Me.OperatorType = type
        End Sub

        Public Property LeftOperand As CriteriaOperator
        Public Property RightOperand As CriteriaOperator
        Public Property OperatorType As BinaryOperatorType

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return visitor.Visit(Me)
        End Function
    End Class

    Public Class UnaryOperator
        Inherits CriteriaOperator

        Public Sub New(ByVal type As UnaryOperatorType, ByVal operand As CriteriaOperator)
            Me.OperatorType = type
            Me.Operand = operand
        End Sub

        Public Property Operand As CriteriaOperator
        Public Property OperatorType As UnaryOperatorType

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return visitor.Visit(Me)
        End Function
    End Class

    Public Class GroupOperator
        Inherits CriteriaOperator

        Public Sub New(ByVal type As GroupOperatorType, ByVal ParamArray operands As CriteriaOperator())
            Me.New(type, DirectCast(operands, IEnumerable(Of CriteriaOperator)))
        End Sub

        Public Sub New(ByVal type As GroupOperatorType, ByVal operands As IEnumerable(Of CriteriaOperator))
            Me.OperatorType = type
            Me.Operands = New CriteriaOperatorCollection(operands)
        End Sub

        Public ReadOnly Property Operands As CriteriaOperatorCollection
        Public Property OperatorType As GroupOperatorType

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return visitor.Visit(Me)
        End Function
    End Class

    Public Class FunctionOperator
        Inherits CriteriaOperator

        Public Sub New(ByVal type As FunctionOperatorType, ByVal ParamArray operands As CriteriaOperator())
            Me.New(type, DirectCast(operands, IEnumerable(Of CriteriaOperator)))
        End Sub

        Public Sub New(ByVal type As FunctionOperatorType, ByVal operands As IEnumerable(Of CriteriaOperator))
            Me.OperatorType = type
            Me.Operands = New CriteriaOperatorCollection(operands)
        End Sub

        Public ReadOnly Property Operands As CriteriaOperatorCollection
        Public Property OperatorType As FunctionOperatorType

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return visitor.Visit(Me)
        End Function
    End Class

    ''' <summary>
    ''' A property of the row, by name; dots reach nested properties.
    ''' </summary>
    Public Class OperandProperty
        Inherits CriteriaOperator

        Public Sub New(ByVal propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Public Property PropertyName As String

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return DirectCast(visitor, IClientCriteriaVisitor(Of T)).Visit(Me)
        End Function
    End Class

    Public Class OperandValue
        Inherits CriteriaOperator

        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub

        Public Property Value As Object

        Public Overrides Function Accept(Of T)(ByVal visitor As ICriteriaVisitor(Of T)) As T
            Return visitor.Visit(Me)
        End Function
    End Class
End Namespace

Namespace DevExpress.Data.Filtering.Helpers
    Public Enum ClauseType
        [Equals]
        DoesNotEqual
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
        Contains
    End Enum

    ''' <summary>
    ''' Rebuilds a criteria tree node by node. Each Visit returns a new node made of the processed
    ''' operands; derived visitors override the nodes they rewrite.
    ''' </summary>
    Public MustInherit Class ClientCriteriaVisitorBase
        Implements IClientCriteriaVisitor(Of Object)

        Protected Function Process(ByVal input As CriteriaOperator) As CriteriaOperator
            If input Is Nothing Then Return Nothing
            Return DirectCast(input.Accept(Of Object)(Me), CriteriaOperator)
        End Function

        Private Function ProcessAll(ByVal operands As IEnumerable(Of CriteriaOperator)) As IEnumerable(Of CriteriaOperator)
            Return operands.Select(Function(o) Process(o)).Where(Function(o) o IsNot Nothing).ToList()
        End Function

        Protected Overridable Function Visit(ByVal theOperator As BinaryOperator) As Object Implements ICriteriaVisitor(Of Object).Visit
            Return New BinaryOperator(Process(theOperator.LeftOperand), Process(theOperator.RightOperand), theOperator.OperatorType)
        End Function

        Protected Overridable Function Visit(ByVal theOperator As UnaryOperator) As Object Implements ICriteriaVisitor(Of Object).Visit
            Return New UnaryOperator(theOperator.OperatorType, Process(theOperator.Operand))
        End Function

        Protected Overridable Function Visit(ByVal theOperator As GroupOperator) As Object Implements ICriteriaVisitor(Of Object).Visit
            Return New GroupOperator(theOperator.OperatorType, ProcessAll(theOperator.Operands))
        End Function

        Protected Overridable Function Visit(ByVal theOperator As FunctionOperator) As Object Implements ICriteriaVisitor(Of Object).Visit
            Return New FunctionOperator(theOperator.OperatorType, ProcessAll(theOperator.Operands))
        End Function

        Protected Overridable Function Visit(ByVal theOperand As OperandValue) As Object Implements ICriteriaVisitor(Of Object).Visit
            Return theOperand
        End Function

        Protected Overridable Function Visit(ByVal theOperand As OperandProperty) As Object Implements IClientCriteriaVisitor(Of Object).Visit
            Return theOperand
        End Function
    End Class
End Namespace
