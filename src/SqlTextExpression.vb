''' <summary>
''' Expression holding literal text, which it returns unchanged for any statement. The parameterless
''' constructor leaves the text Nothing until the Text property sets it.
''' </summary>
Public Class SqlTextExpression
    Inherits SqlExpression
    Private _text As String

    <Obsolete("Just for XML serialization")> _
    Public Sub New()

    End Sub

    Public Sub New(ByVal text As String)
        _text = text
    End Sub

    Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String

        Return _text
    End Function
End Class
