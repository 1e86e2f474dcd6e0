''' <summary>
''' Gives SQL expressions a name to be referred to by, and renders them through the statement's
''' dialect. SqlAlias holds the alias; its parameterless constructor draws a fresh name from a
''' shared counter, so unnamed aliases come out as "a1", "a2" and so on in creation order across all
''' instances. SqlAliasExpression pairs any expression with an alias, and SqlAliasedColumnExpression
''' pairs a column name with one; both leave the SQL formatting to the dialect.
''' </summary>
Public MustInherit Class SqlAlias
    Inherits SqlExpression

    Public [Alias] As String
    ''' <summary>
    ''' Shared by every instance and never reset by this code, so numbering runs on for the life of
    ''' the process.
    ''' </summary>
    Protected Shared AliasNum As Integer

    Public Sub New()
        [Alias] = GetNextAlias()
    End Sub

    Public Sub New(ByVal expAlias As String)
        [Alias] = expAlias
    End Sub

    Public Shared Function GetNextAlias() As String
        ' Increments before building the name, so the first call returns "a1" and the second "a2".
        AliasNum = AliasNum + 1
        Return "a" & AliasNum
    End Function
End Class

Public Class SqlAliasExpression
    Inherits SqlAlias

    Public Expression As SqlExpression

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal exp As SqlExpression)
        MyBase.New()
        Expression = exp
    End Sub

    Public Sub New(ByVal exp As SqlExpression, ByVal expAlias As String)
        MyBase.New(expAlias)
        Expression = exp
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.AliasExpression(Expression.ToString(stmt), Me.Alias)
    End Function
End Class

Public Class SqlAliasedColumnExpression
    Inherits SqlAlias

    Public Sub New(ByVal md As AnsiMetaDataObject)
        ' No base constructor is named here, so SqlAlias's parameterless constructor runs first
        ' and advances the shared counter, even in the overloads that then replace the alias.
        ColumnName = md.Column
    End Sub

    Public Sub New(ByVal md As AnsiMetaDataObject, _
                   ByVal mdAlias As String)
        Me.New(md)
        [Alias] = mdAlias
    End Sub

    Public Sub New(ByVal md As AnsiMetaDataObject, _
                   ByVal mdAlias As SqlAlias)
        Me.New(md)
        [Alias] = mdAlias.Alias
    End Sub

    Public Sub New(ByVal colName As String, _
                   ByVal mdAlias As String)
        ColumnName = colName
        [Alias] = mdAlias
    End Sub

    Public Property ColumnName() As String

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.AliasedColumn(ColumnName, Me.Alias)
    End Function


    Public Overrides Function ToString() As String
        ' The debug form shows only the column name; the alias appears only in dialect output.
        Return ColumnName
    End Function

End Class
