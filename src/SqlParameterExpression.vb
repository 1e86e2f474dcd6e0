''' <summary>
''' Binds a value as a command parameter rather than writing it into the SQL. Each render creates a
''' new placeholder holding the value, appends it to the statement's Parameters, and returns the
''' placeholder's token for the text, so rendering twice without clearing Parameters adds two
''' placeholders.
''' </summary>
Public Class SqlParameterExpression
    Inherits SqlExpression

    Public Value As Object

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal o As Object)
        Value = o
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Dim access As DataAccessFactory = stmt.DataAccessFactory

        Dim param As DataAccessFactory.ParameterPlaceholder = access.NewParameter
        access.SetParam(param, Value)
        stmt.Parameters.Add(param)
        Return param.CommandToken
    End Function

End Class
