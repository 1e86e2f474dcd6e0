''' <summary>
''' Abstract base for pieces of SQL: each subclass renders its text for a given SqlStatement, while
''' plain ToString returns the Description. Clone gives a shallow member-wise copy.
''' </summary>
Public MustInherit Class SqlExpression
    Implements ICloneable

    Private _desc As String
    Public MustOverride Overloads Function ToString(ByVal stmt As SqlStatement) As String

    Public Overrides Function ToString() As String
        Return Description
    End Function

    Public Property Description() As String
        Get
            Return _desc
        End Get
        Set(value As String)
            _desc = value
        End Set
    End Property

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
