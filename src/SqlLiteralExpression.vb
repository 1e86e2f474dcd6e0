''' <summary>
''' Wraps a raw value that the dialect writes straight into the SQL text through its literal
''' formatting, instead of binding it as a parameter; the debug form is the value's own text and
''' throws when Literal is Nothing.
''' </summary>
Public Class SqlLiteralExpression
    Inherits SqlExpression

    Public Literal As Object

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal literal As Object)
        MyBase.new()
        Me.Literal = literal
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.Literal(Literal)
    End Function

    Public Overrides Function ToString() As String
        Return Literal.ToString
    End Function
End Class
