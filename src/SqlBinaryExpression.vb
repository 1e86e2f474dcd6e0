''' <summary>
''' Models two-operand predicates: the abstract base holds left and right operands and deep-copies
''' both on Clone, and SqlEqualExpression renders them through the dialect's equality predicate.
''' Because Clone replaces each operand with its own clone, changing a copy's operand tree leaves
''' the original untouched.
''' </summary>
Public MustInherit Class SqlBinaryExpression
    Inherits SqlExpression


    Public LValue As SqlExpression
    Public RValue As SqlExpression

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function Clone() As Object
        Dim copy As SqlBinaryExpression = CType(MyBase.Clone, SqlBinaryExpression)
        ' Both operands must be set; a Nothing operand throws here.
        copy.LValue = CType(LValue.Clone, SqlExpression)
        copy.RValue = CType(RValue.Clone, SqlExpression)
        Return copy
    End Function

End Class

Public Class SqlEqualExpression

    Inherits SqlBinaryExpression


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal LVal As SqlExpression, ByVal RVal As SqlExpression)
        MyBase.new()
        LValue = LVal
        RValue = RVal
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' Left renders before right, so parameter operands join stmt.Parameters in that order.
        Return stmt.Dialect.EqualsPredicate(LValue.ToString(stmt), RValue.ToString(stmt))
    End Function

End Class
