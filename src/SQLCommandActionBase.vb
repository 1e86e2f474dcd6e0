''' <summary>
''' Profile-wizard steps that run a SQL statement against a data source and report on the result.
''' The base only holds the data source and statement. The NULL-check action builds its statement in
''' the constructor: all columns from the column's table, aliased "a", where that column is NULL.
''' Execute runs the statement's text, writes the column title once and reports the returned row
''' count.
''' </summary>
Public MustInherit Class SQLCommandActionBase
    Inherits ProfileWizardAction
    Public DataSource As DataSource
    Public Command As SqlStatement
    Sub New(ByVal ds As DataSource)
        DataSource = ds
    End Sub
    Sub New(ByVal ds As DataSource, ByVal cmd As SqlStatement)
        DataSource = ds
        Me.Command = cmd
    End Sub
End Class

Public Class SQLColIsNullAction
    Inherits SQLCommandActionBase
    Private _col As AnsiMetaDataObject
    Public Property Column() As AnsiMetaDataObject
        Get
            Return _col
        End Get
        Set(ByVal value As AnsiMetaDataObject)
            ' Setting Column after construction changes the title and description but not Command,
            ' which was built from the constructor's column.
            _col = value
        End Set
    End Property
    Sub New(ByVal ds As DataSource, ByVal col As AnsiMetaDataObject)
        MyBase.New(ds)
        _col = col
        Dim stmt As New SelectSqlStatement(Me.DataSource)
        ' The FROM item uses a truncated clone, so the caller's col is left unchanged, while the
        ' WHERE clause uses col itself.
        Dim amd As AnsiMetaDataObject = col.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
        Dim [alias] As String = "a"
        stmt.SelectClause.Add(New SqlAliasedColumnExpression(stmt.DataSource.LanguageFactory.AllColumnsClause, [alias]))
        Dim tableExpr As SqlExpression = New SqlMetaDataExpression(amd)
        'want alias to this table in next step
        Dim AliasedTableExpr As New SqlAliasExpression(tableExpr, [alias])
        stmt.From.Add(AliasedTableExpr)
        stmt.WhereClause = New SqlIsNullExpression(New SqlAliasedColumnExpression(col, [alias]))
        Me.Command = stmt
    End Sub
    Public Overrides Function Execute(ByVal args As ProfileWizardActionExecutionContext) As RepositoryObject
        Dim dstc As New DataSourceTextCommand(Me.DataSource, Me.Command.ToString)
        dstc.Description = Me.Description
        dstc.Execute()
        ColumnTitle(args, Column)
        annotionNULLBody(args.rtf, dstc.Result.Rows.Count)
        Return dstc
    End Function

    Protected Sub annotionNULLBody(ByVal rtf As System.Text.StringBuilder, ByVal NULLs As Long)
        rtf.Append("\pard NULL rows:" & vbTab & NULLs.ToString & "\par ")
        ' Only a zero count adds the "no NULLs" line and the blank line after it.
        If NULLs = 0 Then
            rtf.Append("\pard There are no NULLs. \par \par ")
            Return
        End If
    End Sub
    Public Overrides ReadOnly Property Description() As String
        Get
            Return Me.Column.ToString & " Null values"
        End Get
    End Property
End Class
