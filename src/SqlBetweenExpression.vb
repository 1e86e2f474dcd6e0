' Builds range and list-membership predicates over a tested value held in InnerExpression. The SQL
' forms render each piece and hand the strings to the statement's dialect, which decides the final
' text; the parameterless ToString gives a readable form only. SqlBetweenExpression takes its
' bounds either as expressions or as raw values that it wraps as literals. SqlInExpression keeps
' the raw list entries and passes them to the dialect unrendered.
Imports System.Collections

Public Class SqlBetweenExpression
    Inherits NestedSqlExpression

    Public LowerValue As SqlExpression
    Public UpperValue As SqlExpression

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal testValue As SqlExpression, _
                   ByVal lowerValue As SqlExpression, _
                   ByVal upperValue As SqlExpression)
        MyBase.New()
        InnerExpression = testValue
        Me.LowerValue = lowerValue
        Me.UpperValue = upperValue
    End Sub

    Public Sub New(ByVal valueExpression As SqlExpression, _
                   ByVal lowerValue As Object, _
                   ByVal upperValue As Object)

        MyBase.New()
        InnerExpression = valueExpression
        ' Raw bounds are formatted by the dialect's literal rules, not bound as parameters; (col,
        ' 1, 10) gives two literal expressions for 1 and 10.
        Me.LowerValue = New SqlLiteralExpression(lowerValue)
        Me.UpperValue = New SqlLiteralExpression(upperValue)

    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String

        Return stmt.Dialect.Between(InnerExpression.ToString(stmt), LowerValue.ToString(stmt), UpperValue.ToString(stmt))

    End Function

    Public Overrides Function ToString() As String
        Return String.Format("{0} between {1} and {2}", _
            InnerExpression.ToString, LowerValue.ToString, UpperValue.ToString)
    End Function

End Class

Public Class SqlInExpression
    Inherits NestedSqlExpression


    Public TestExpressions As ArrayList = New ArrayList

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueExpression As SqlExpression, _
                   ByVal literalValues As ICollection)
        MyBase.new()
        InnerExpression = valueExpression
        ' Entries are stored as given, not wrapped in expressions; an empty collection leaves the
        ' list empty.
        TestExpressions.AddRange(literalValues)
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' Only the tested value is rendered here; the dialect receives the list entries themselves
        ' and formats them.
        Return stmt.Dialect.InListLiteral(InnerExpression.ToString(stmt), TestExpressions)

    End Function

    Public Overrides Function ToString() As String
        ' The debug form stands in "<List>" for the entries, so it never shows their values.
        Return String.Format("{0} in <List>", _
        InnerExpression.ToString)
    End Function


End Class
