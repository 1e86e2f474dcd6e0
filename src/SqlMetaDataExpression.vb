''' <summary>
''' Two leaf expressions: SqlFalseExpression renders the dialect's always-false predicate, and
''' SqlMetaDataExpression wraps a metadata object that formats itself for the statement's dialect.
''' The debug form is the metadata object's own text.
''' </summary>
Public Class SqlFalseExpression
    Inherits SqlExpression


    Public Sub New()
        MyBase.new()
    End Sub


    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.FalsePredicate
    End Function

End Class

Public Class SqlMetaDataExpression
    Inherits SqlExpression

    Private _md As AnsiMetaDataObject

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal md As AnsiMetaDataObject)
        MyBase.New()
        _md = md
    End Sub

    Public Sub New(ByVal md As AnsiMetaDataObject, ByVal mdAlias As String)
        ' The mdAlias argument is not stored, so this has the same result as the single-argument
        ' constructor.
        Me.New(md)
    End Sub

    Public Property MetaData() As AnsiMetaDataObject
        Get
            Return _md
        End Get

        Set(ByVal value As AnsiMetaDataObject)
            _md = value
        End Set

    End Property

    Public Overrides Function ToString() As String
        Return _md.ToString
    End Function

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' Output depends only on the dialect; the statement itself is not passed on.
        Return _md.ToString(stmt.Dialect)
    End Function


End Class
