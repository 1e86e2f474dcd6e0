''' <summary>
''' Joins a list of predicates with "and" or "or", where the subclass picks the word and this base
''' builds both the SQL text and the debug text the same way. An empty list gives Nothing, a single
''' item is rendered bare, and two or more are each bracketed and separated by the word. Clone gives
''' the copy its own list of cloned items.
''' </summary>
Public MustInherit Class SqlPredicateListExpression
    Inherits SqlExpression


    Public Expressions As SqlExpressionCollection = New SqlExpressionCollection

    Public Sub Add(ByVal exp As SqlExpression)
        ' Nothing is ignored by the collection, so it never becomes an item.
        Expressions.Add(exp)
    End Sub

    Protected Function JoinToString(ByVal joinText As String) As String

        Select Case Expressions.Count
            Case 0
                ' Nothing rather than an empty string, so an empty list yields no text at all.
                Return Nothing
            Case 1
                Return Expressions(0).ToString
        End Select

        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To Expressions.Count - 1
            If i > 0 Then
                sb.Append(" ")
                sb.Append(joinText)
                sb.Append(" ")
            End If
            ' Items "a = 1" and "b = 2" joined with "and" give "(a = 1) and (b = 2)"; the brackets
            ' keep a nested or-list grouped inside an and-list.
            sb.Append("(")
            sb.Append(Expressions(i).ToString)
            sb.Append(")")
        Next
        Return sb.ToString

    End Function

    Protected Function JoinExpressions(ByVal joinText As String, ByVal stmt As SqlStatement) As String

        Select Case Expressions.Count
            Case 0
                Return Nothing
            Case 1
                ' Items render in list order, so parameter placeholders join stmt.Parameters in
                ' that order.
                Return Expressions(0).ToString(stmt)
        End Select

        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To Expressions.Count - 1
            If i > 0 Then
                sb.Append(" ")
                sb.Append(joinText)
                sb.Append(" ")
            End If
            sb.Append("(")
            sb.Append(Expressions(i).ToString(stmt))
            sb.Append(")")
        Next
        Return sb.ToString

    End Function

    Public Overrides Function Clone() As Object
        Dim copy As SqlPredicateListExpression = CType(MyBase.Clone, SqlPredicateListExpression)
        ' Replaces the list reference copied from the original, so later Add calls on the copy do
        ' not change the original.
        copy.Expressions = Expressions.Clone
        Return copy
    End Function

End Class

Public Class SqlAndExpression
    Inherits SqlPredicateListExpression


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal exp1 As SqlExpression, ByVal exp2 As SqlExpression)
        ' A Nothing operand is dropped by the collection: New SqlAndExpression(x, Nothing) renders
        ' as x alone, without brackets.
        Expressions.Add(exp1)
        Expressions.Add(exp2)
    End Sub


    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return JoinExpressions("and", stmt)
    End Function

    Public Overrides Function ToString() As String
        Return JoinToString("and")
    End Function

End Class

Public Class SqlOrExpression
    Inherits SqlPredicateListExpression


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal exp1 As SqlExpression, ByVal exp2 As SqlExpression)
        Expressions.Add(exp1)
        Expressions.Add(exp2)
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return JoinExpressions("or", stmt)
    End Function

    Public Overrides Function ToString() As String
        Return JoinToString("or")
    End Function

End Class
