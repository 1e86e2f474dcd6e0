' Models SQL statements over a data source. The base class holds the source, the FROM list, the
' WHERE clause and the Parameters list that rendering fills, and it takes Dialect and
' DataAccessFactory from the source. SelectSqlStatement renders its clauses through the dialect
' and runs the text with the collected parameters, or, for a DataTableDataSource, filters the
' table in memory by giving the rendered WHERE and ORDER BY text to a DataView.
' UnionAllSqlStatement joins rendered sub-selects and gathers their parameters. Update and insert
' build their text directly, and their Execute, like delete's, returns Nothing.
Imports System.Xml.Serialization

Public MustInherit Class SqlStatement

    Public DataSource As DataSource
    ''' <summary>
    ''' Filled as a side effect of rendering, for example by SqlParameterExpression, in the order
    ''' the expressions are rendered.
    ''' </summary>
    Public Parameters As DataAccessFactory.ParameterPlaceholderCollection = New DataAccessFactory.ParameterPlaceholderCollection
    Public From As SqlExpressionCollection = New SqlExpressionCollection
    Public WhereClause As SqlExpression


    Public Sub New(ByVal source As DataSource)
        MyBase.new()
        Me.DataSource = source
    End Sub

    Public ReadOnly Property DataAccessFactory() As DataAccessFactory
        Get
            ' Both properties read through DataSource, so a statement built with Nothing fails at
            ' its first render.
            Return DataSource.AccessFactory
        End Get
    End Property

    Public ReadOnly Property Dialect() As SqlDialect
        Get
            Return DataSource.LanguageFactory
        End Get
    End Property

    Public MustOverride Function Execute() As DataSet

    Public Function CommaSeperate(ByVal exps As SqlExpressionCollection) As String

        ' Each expression renders against this statement, so it may add placeholders to
        ' Parameters; items "a" and "b" give "a, b", and an empty collection gives "".
        Dim sb As New System.Text.StringBuilder
        Dim str As String
        Dim i As Integer

        Dim Expression As SqlExpression
        For Each Expression In exps
            If i > 0 Then
                sb.Append(", ")
            End If

            str = Expression.ToString(Me)
            sb.Append(str)
            i = i + 1
        Next

        Return sb.ToString
    End Function

End Class

Public Class SelectSqlStatement
    Inherits SqlStatement

    Public SelectClause As SqlExpressionCollection = New SqlExpressionCollection
    Public GroupBy As SqlExpressionCollection = New SqlExpressionCollection
    Public Orderby As SqlExpressionCollection = New SqlExpressionCollection
    Public HavingClause As SqlExpression

    Public ExecutedCommand As String 'used to build the sql command for auditing/logging purposes

    Public Sub New(ByVal source As DataSource)
        MyBase.New(source)
    End Sub

    Public Overrides Function Execute() As DataSet
        Try
            ' No SQL is issued for a DataTable source: the filtered, sorted view is copied with
            ' ToTable into a new DataSet.
            If TypeOf DataSource Is DataTableDataSource Then
                Dim dds As DataTableDataSource = CType(DataSource, DataTableDataSource)
                Dim dset As DataSet = New DataSet
                dset.Tables.Add(DataView(dds.DataTable).ToTable)
                Return dset

            Else
                Dim DAO As DataAccessFactory = DataAccessFactory
                ' Rendering fills Parameters, so the text must exist before ParamList reads
                ' it. ToString clears Parameters first, so each render holds one set of
                ' placeholders.
                Dim query As String = ToString()
                ' Keeps the text of the last run.
                ExecutedCommand = query
                Return DAO.ExecuteCommand(query, DAO.ParamList(Parameters))
            End If
        Catch ex As Exception
            ' The exception is logged and rethrown, so callers still see the failure.
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Public Function ExecuteReader() As IDataReader
        Try
            If TypeOf DataSource Is DataTableDataSource Then
                Dim dds As DataTableDataSource = CType(DataSource, DataTableDataSource)
                ' The reader runs over a copied table, not the source DataTable.
                Return New DataTableReader(DataView(dds.DataTable).ToTable)
            End If

            ' Rendered before ParamList reads Parameters, as in Execute; ExecutedCommand is not
            ' updated on this path.
            Dim sql As String = ToString()
            Dim access As DataAccessFactory = DataAccessFactory
            Return access.ExecuteReader(sql, access.ParamList(Parameters))
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try

    End Function

    Public Function DataView(ByVal dt As DataTable) As DataView

        Try
            If WhereClause Is Nothing Then
                ' Here ExecutedCommand also serves as the row filter, and a Nothing filter lets
                ' every current row through.
                ExecutedCommand = Nothing
            Else
                ' The rendered WHERE text becomes a DataView row filter, so the dialect must
                ' produce an expression DataView accepts.
                ExecutedCommand = WhereClause.ToString(Me)
            End If
            dt.CaseSensitive = True ' strings compare as SQL compares them
            ' The rendered Orderby list is the sort string; an empty list gives "" and leaves rows
            ' unsorted.
            Return New DataView(dt, ExecutedCommand, CommaSeperate(Orderby), DataViewRowState.CurrentRows)
        Catch ex As Exception
            TraceLog.Log(ex, "Unable to build view: " & ExecutedCommand)
            Throw ex
        End Try

    End Function

    Public Overrides Function ToString() As String

        ' Rendering order is WHERE, then HAVING, then the select, from, group by and order by
        ' lists left to right, and Parameters gains placeholders in that order.
        Parameters.Clear()
        Dim where As String = Nothing
        If Not WhereClause Is Nothing Then
            where = WhereClause.ToString(Me)
        End If

        Dim having As String = Nothing
        If Not HavingClause Is Nothing Then
            having = HavingClause.ToString(Me)
        End If

        Dim Sql As String = Dialect.SelectStatement(
            CommaSeperate(SelectClause), CommaSeperate(From), where, CommaSeperate(GroupBy), having, CommaSeperate(Orderby))

        Return Sql

    End Function

End Class

Public Class UnionAllSqlStatement
    Inherits SqlStatement

    Public SubSelects As List(Of SqlStatement) = New List(Of SqlStatement)
    Public ExecutedCommand As String

    Public Sub New(ByVal ds As DataSource)
        MyBase.new(ds)
    End Sub

    Public Overrides Function Execute() As System.Data.DataSet

        Try
            ' Parameters is rebuilt on each run. It is filled from each sub-select after
            ' ToString renders them, so it holds the placeholders of this render.
            If SubSelects.Count < 1 Then Throw New ArgumentException("Union all statement has no sub selects")
            Dim DAO As DataAccessFactory = DataAccessFactory
            ' Rendering each sub-select clears and refills its own Parameters, so the copy below
            ' must come after this call.
            Dim query As String = ToString()
            Parameters.Clear()
            ' The loop variable is SelectSqlStatement, so a sub-select of any other statement type
            ' throws a cast error here and in ToString.
            For Each select0 As SelectSqlStatement In SubSelects
                For Each param As DataAccessFactory.ParameterPlaceholder In select0.Parameters
                    Parameters.Add(param)
                Next
            Next

            ExecutedCommand = query
            Return DAO.ExecuteCommand(query, DAO.ParamList(Parameters))
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try

    End Function

    Public Overrides Function ToString() As String
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder
        For Each sel As SelectSqlStatement In SubSelects
            If i > 0 Then
                'UnionAllStatements do not automatically have returns and linefeeds because they need to be 
                'delimited in the debugger or xml output
                If Not Char.IsWhiteSpace(sb.Chars(sb.Length - 1)) Then
                    ' A line break is added only when the text so far does not already end in
                    ' whitespace, and then "union all " and a line break follow.
                    sb.Append(vbCrLf)
                End If
                sb.Append("union all " & vbCrLf)
            End If
            ' Rendering the sub-select also resets and refills its Parameters.
            sb.Append(sel.ToString)

            i = i + 1
        Next

        Return sb.ToString
    End Function

End Class

<Obsolete()> _
Public Class InsertSqlStatement
    Inherits SqlStatement

    ''' <summary>
    ''' Column names are written into the text exactly as stored, with no dialect quoting.
    ''' </summary>
    Private _columnNames As Specialized.StringCollection = New Specialized.StringCollection
    Public Values As SqlExpressionCollection = New SqlExpressionCollection

    Public Sub New(ByVal source As DataSource)
        MyBase.New(source)
    End Sub


    Public Property ColumnNames() As System.Collections.Specialized.StringCollection
        Get
            Return _columnNames
        End Get
        Set(ByVal Value As System.Collections.Specialized.StringCollection)
            _columnNames = Value
        End Set
    End Property

    Public Overrides Function ToString() As String

        Dim sb As New System.Text.StringBuilder
        sb.Append("insert into ")
        ' Only the first From entry is used, and an empty From list throws.
        sb.Append(From(0).ToString(Me))
        sb.Append(" (")
        For i As Integer = 0 To ColumnNames.Count - 1
            If i > 0 Then
                sb.Append(", ")
            End If
            sb.Append(ColumnNames(i))
        Next

        sb.Append(") values (")

        For i As Integer = 0 To Values.Count - 1
            If i > 0 Then
                sb.Append(", ")
            End If
            sb.Append(Values(i).ToString(Me))
        Next

        sb.Append(")")

        Return sb.ToString

    End Function

    Public Overrides Function Execute() As Data.DataSet
        ' Does nothing and returns Nothing; the text from ToString must be run elsewhere.
        Return Nothing
    End Function

End Class

Public Class UpdateSqlStatement
    Inherits SqlStatement

    Private _columnNames As Specialized.StringCollection = New Specialized.StringCollection
    Public Values As SqlExpressionCollection = New SqlExpressionCollection

    Public Sub New(ByVal source As DataSource)
        MyBase.new(source)
    End Sub

    Public Sub New(ByVal source As DataSource, _
                   ByVal tableName As String, _
                   ByVal columnNames() As String, _
                   ByVal params As IEnumerable)

        ' Values are built from the placeholders' tokens only; the placeholders are not added to
        ' Parameters. Column i pairs with the i-th placeholder.
        Me.New(source)

        From.Add(New SqlTextExpression(tableName))

        Me.ColumnNames.AddRange(columnNames)

        For Each Param As DataAccessFactory.ParameterPlaceholder In params
            Values.Add(New SqlTextExpression(Param.CommandToken))
        Next

    End Sub


    Public Property ColumnNames() As System.Collections.Specialized.StringCollection
        Get
            Return _columnNames
        End Get
        Set(ByVal Value As System.Collections.Specialized.StringCollection)
            _columnNames = Value
        End Set
    End Property

    Public Overrides Function ToString() As String

        Dim sb As New Text.StringBuilder
        sb.Append("update ")
        sb.Append(From(0).ToString(Me))
        sb.Append(" set ")

        ' ColumnNames drives the loop, so Values needs at least as many entries or indexing
        ' throws, and extra values are ignored; columns a and b with tokens T1 and T2 give "update
        ' t set a = T1, b = T2".
        For i As Integer = 0 To ColumnNames.Count - 1
            If i > 0 Then
                sb.Append(", ")
            End If
            sb.Append(ColumnNames(i))
            sb.Append(" = ")
            sb.Append(Values(i).ToString(Me))
        Next

        ' With no WHERE clause the text has no where part, and in SQL such an update applies to
        ' every row.
        If Not WhereClause Is Nothing Then
            sb.Append(" where ")
            sb.Append(WhereClause.ToString(Me))
        End If

        Return sb.ToString

    End Function

    Public Overrides Function Execute() As Data.DataSet
        ' Does nothing and returns Nothing, as in the insert statement.
        Return Nothing
    End Function

End Class

Public Class DeleteSqlStatement
    Inherits SqlStatement

    Public Sub New(ByVal source As DataSource)
        MyBase.New(source)
    End Sub

    Public Overrides Function Execute() As Data.DataSet
        ' Does nothing and returns Nothing.
        Return Nothing
    End Function


End Class
