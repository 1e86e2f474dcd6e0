' Builds and runs grouped count queries over one table or view and keeps the outcome as a
' repository result, plus a subclass that fetches the detail rows behind chosen result rows.
' DataSourceAggregate turns each grouping into an aliased column for SELECT and GROUP BY, appends
' the dialect's count-all column and optional HAVING bounds, then captions and renames result
' columns by position. CreateDrilldown hands the source, alias, groupings and selected rows to a
' DataSourceAggregateDrilldown, whose Execute ORs one AND-match per tuple row. Both record
' failures in ErrorText rather than throwing; CloneAndExecute clones, maps, executes and persists
' in that order.
Imports System.ComponentModel
Imports System.Management
Imports System.Xml
Imports System.Xml.Serialization
Imports Replay.DataSource
Imports Replay.SqlDialect
Imports Replay.Cerealizer

#Region "base Aggreagate class"


''' <summary>
''' quires a source on aggregate value on fields
''' </summary>
Public Class DataSourceAggregate
    Inherits DataSourceCommandBase
    Implements IRepositoryObjectExecutable

    ''' <summary>
    ''' Grouping expressions in result column order: each becomes one SELECT and one GROUP BY item,
    ''' and entry i here must line up with column i of the result table and of drilldown tuple rows.
    ''' </summary>
    Public Groupings As New SqlExpressionCollection

    ''' <summary>
    ''' The table or view the aggregate reads from, aliased by RowSourceAlias in the FROM clause;
    ''' normally a SqlMetaDataExpression cut to object level. Like Groupings it is serialized as a
    ''' SqlExpression, so the serializer must know the concrete expression types.
    ''' </summary>
    Public RowSource As SqlExpression

#Region "Properties"
    ''' <summary>
    ''' Every grouping column and the drilldown's all-columns select are qualified with this alias,
    ''' so it has to match the alias given to RowSource in the FROM clause.
    ''' </summary>
    Dim _rowSourceAlias As String = "a"

    Public Property RowSourceAlias() As String
        Get
            Return _rowSourceAlias
        End Get
        Set(ByVal Value As String)
            ' An empty or Nothing value is ignored, since VB compares Nothing as equal to "", so
            ' the alias can never become blank.
            If Value <> "" Then _rowSourceAlias = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower HAVING bound on the per-group count, exclusive; zero or negative adds no bound. For
    ''' example 1 keeps only values that occur at least twice.
    ''' </summary>
    Dim _cardinalityGreaterThan As Integer

    Public Property CardinalityGreaterThan() As Integer
        Get
            Return _cardinalityGreaterThan
        End Get
        Set(ByVal Value As Integer)
            _cardinalityGreaterThan = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper HAVING bound on the per-group count, exclusive; zero or negative adds no bound.
    ''' </summary>
    Dim _cardinalityLessThan As Integer

    Public Property CardinalityLessThan() As Integer
        Get
            Return _cardinalityLessThan
        End Get
        Set(ByVal Value As Integer)
            _cardinalityLessThan = Value
        End Set
    End Property

    ''' <summary>
    ''' When true the dialect's count-all expression is appended as the last select column and later
    ''' renamed to Count.
    ''' </summary>
    Public PerformCountTuple As Boolean = True

#End Region


    Sub New()

    End Sub

    ''' <summary>
    ''' Builds a list-of-values aggregate: a single grouping on col, reading from a clone of col
    ''' truncated at column level.
    ''' </summary>
    Public Sub New(ByVal source As DataSource, ByVal col As AnsiMetaDataObject)
        Me.DataSource = source

        Dim cc As AnsiMetaDataObject = col.Clone
        cc.Truncate(AnsiMetaDataObject.Level.Column)
        RowSource = New SqlMetaDataExpression(cc)

        Groupings.Add(New SqlMetaDataExpression(col))

        Description = col.Column & " List of Values"
    End Sub

    ''' <summary>
    ''' Adds the base terms, then the terms of each distinct metadata object found in the groupings;
    ''' RowSource is not scanned here.
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As System.Collections.Generic.List(Of RepositorySearchAttribute)
        MyBase.AddSearchTerms(l)

        'metaddata
        Dim allmd As New List(Of AnsiMetaDataObject)
        For Each md1 As SqlExpression In Groupings
            RepositoryObjectMappingHelper.AddAnsiObjects(md1, allmd)
        Next

        'distinct references to the same object
        Dim md As New AnsiMetaDataObjectCollection(True)
        md.AddRange(allmd)

        For Each md1 As AnsiMetaDataObject In md
            md1.AddSearchTerms(l)
        Next

        Return l
    End Function
    Public Overrides Sub Execute()
        ExecuteAggregate()
    End Sub

    ' aggregate sql stuff


    ''' <summary>
    ''' build the command
    ''' </summary>
    Private Sub ExecuteAggregate()
        ' Any failure, including a result with no tables, leaves the message in ErrorText while
        ' InnerResultObject and ResultHandle stay Nothing from the reset below.
        Try
            'clear all the variables
            ErrorText = Nothing
            InnerResultObject = Nothing
            ResultHandle = Nothing

            Dim acc As DataAccessFactory = DataSource.AccessFactory
            Dim lang As SqlDialect = DataSource.LanguageFactory

            ' One caption per result column, filled in select order so that entry i describes
            ' column i of the returned table.
            Dim tupleCaptionList As New List(Of String)

            Dim sqlsel As New SelectSqlStatement(DataSource)

            Dim rsae As New SqlAliasExpression(RowSource, RowSourceAlias)

            sqlsel.From.Add(rsae)

            ' createGroupingTuple is called separately for SELECT and GROUP BY so each clause gets
            ' its own expression instance.
            For Each tup As SqlExpression In Groupings
                tupleCaptionList.Add(tupleCaption(tup))
                sqlsel.SelectClause.Add(createGroupingTuple(tup))
                sqlsel.GroupBy.Add(createGroupingTuple(tup))
            Next

            If PerformCountTuple Then
                sqlsel.SelectClause.Add(New SqlTextExpression(lang.AggregateCountAll))
                tupleCaptionList.Add(lang.AggregateCountAll)

            End If

            ' Without groupings the count covers the whole row source, so no HAVING bound is
            ' applied even when the cardinality properties are set.
            If Groupings.Count > 0 Then
                'do the cardinality restraint
                Dim scard As New SqlAndExpression

                If CardinalityGreaterThan > 0 Then
                    ' With CardinalityGreaterThan = 1 and CardinalityLessThan = 10 the HAVING
                    ' clause becomes count > 1 AND count < 10, keeping groups of 2 through 9 rows.
                    scard.Add(New SqlTextExpression(lang.AggregateCountAll & " > " & CardinalityGreaterThan.ToString))
                End If

                If CardinalityLessThan > 0 Then
                    scard.Add(New SqlTextExpression(lang.AggregateCountAll & " < " & CardinalityLessThan.ToString))
                End If

                If scard.Expressions.Count > 0 Then
                    sqlsel.HavingClause = scard
                End If
            End If

            ExecutionStart = Now
            Dim ds As DataSet = sqlsel.Execute()
            Dim dt As DataTable = ds.Tables(0)

            ExecutionEnd = Now


            'does the column renaming
            DatasetHelper.RenameNaughtyColumns(dt)

            ' Keyed on the SQL text actually sent, which is only known after the statement has
            ' run.
            Me.SetKinBySqlHash(acc, sqlsel.ExecutedCommand)


            'change the names of the return
            For i As Integer = 0 To dt.Columns.Count - 1
                Dim capt As String = tupleCaptionList(i)
                If capt <> "" Then dt.Columns(i).Caption = capt
            Next

            ' The grouping columns are the first Groupings.Count columns because they were added
            ' to SELECT before the count.
            For i As Integer = 0 To Groupings.Count - 1
                DatasetHelper.RenameColumnWithSubcript(dt.Columns(i), resultColumnname(Groupings(i)))
            Next

            If PerformCountTuple Then
                ' The count column is last because it was appended after every grouping.
                DatasetHelper.RenameColumnWithSubcript(dt.Columns(dt.Columns.Count - 1), "Count")
            End If

            InnerResultObject = New CompactDataSetRepositoryObject(ds, Me)
            ResultHandle = New RepositoryObjectHandle(InnerResultObject)
        Catch ex As Exception
            ErrorText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Like createGroupingTuple, except that a nested expression is rewritten in place instead of
    ''' cloned, and any other expression kind is rejected with ArgumentException.
    ''' </summary>
    Protected Function createRawTuple(ByVal exp As SqlExpression) As SqlExpression
        If TypeOf exp Is SqlMetaDataExpression Then
            Return New SqlAliasedColumnExpression(CType(exp, SqlMetaDataExpression).MetaData, RowSourceAlias)
        ElseIf TypeOf exp Is NestedSqlExpression Then
            Dim nse As NestedSqlExpression = CType(exp, NestedSqlExpression)
            nse.InnerExpression = New SqlAliasedColumnExpression(CType(nse.InnerExpression, SqlMetaDataExpression).MetaData, RowSourceAlias)
            Return nse
        Else
            Throw New ArgumentException("Can't determine source column meta data")
        End If
    End Function
    ''' <summary>
    ''' Qualifies a grouping with RowSourceAlias. A nested expression is cloned before its inner
    ''' metadata is replaced, so the stored Groupings entry keeps its unaliased form; its inner
    ''' expression must be a SqlMetaDataExpression or the cast throws. Other expressions are used
    ''' unchanged.
    ''' </summary>
    Protected Function createGroupingTuple(ByVal exp As SqlExpression) As SqlExpression
        If TypeOf exp Is SqlMetaDataExpression Then
            Dim acc As AnsiMetaDataObject = CType(exp, SqlMetaDataExpression).MetaData
            Return New SqlAliasedColumnExpression(acc, RowSourceAlias)
        ElseIf TypeOf exp Is NestedSqlExpression Then
            Dim nse As NestedSqlExpression = CType(exp.Clone, NestedSqlExpression)
            nse.InnerExpression = New SqlAliasedColumnExpression(CType(nse.InnerExpression, SqlMetaDataExpression).MetaData, RowSourceAlias)
            Return nse
        Else
            Return exp
        End If
    End Function
    ''' <summary>
    ''' Caption source: the column name for a plain metadata expression, the expression's text for
    ''' one carrying a column-name suffix, otherwise Nothing.
    ''' </summary>
    Protected Function tupleCaption(ByVal exp As SqlExpression) As String
        If TypeOf exp Is SqlMetaDataExpression Then
            Dim acc As AnsiMetaDataObject = CType(exp, SqlMetaDataExpression).MetaData
            Return acc.Column
        ElseIf TypeOf exp Is IColumnNameFunctionSuffix Then

            Return exp.ToString

        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Result column name: the plain column name, or column and suffix joined by an underscore for
    ''' a nested suffixed expression (column Amount with suffix Sum gives Amount_Sum); anything else
    ''' is named exp.
    ''' </summary>
    Protected Function resultColumnname(ByVal exp As SqlExpression) As String
        If TypeOf exp Is SqlMetaDataExpression Then
            Dim acc As AnsiMetaDataObject = CType(exp, SqlMetaDataExpression).MetaData
            Return acc.Column

        ElseIf TypeOf exp Is IColumnNameFunctionSuffix AndAlso TypeOf exp Is NestedSqlExpression Then

            Dim nest As NestedSqlExpression = CType(exp.Clone, NestedSqlExpression)
            Dim acc As AnsiMetaDataObject = CType(nest.InnerExpression, SqlMetaDataExpression).MetaData
            Dim ncsf As IColumnNameFunctionSuffix = CType(exp, IColumnNameFunctionSuffix)
            Return acc.Column & "_" & ncsf.Suffix
        Else
            Return "exp"
        End If
    End Function

    ''' <summary>
    ''' Works on a clone so this definition stays as it is; the clone is registered in the context
    ''' before mapping, and exceptions are logged and then rethrown.
    ''' </summary>
    Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
        Dim di As DataSourceAggregate = Nothing
        Try
            di = Me.Clone()
            context.AddClonedObject(New RepositoryObjectHandle(Me), New RepositoryObjectHandle(di))

            di.Map(context.DataSourceMappings)
            di.Description = context.DescriptionMapping(Me)
            di.Execute()

            di.Persist()

            Return di
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try

    End Function


    'mapping
    Private Sub Map(ByVal mappings As List(Of DataSourceMapping))
        ' Without a matching mapping the clone keeps its original source and objects. When one is
        ' found, the target source is cloned and every metadata reference in RowSource and
        ' Groupings is rewritten through the object mappings.
        Dim mapping As DataSourceMapping = RepositoryObjectMappingHelper.FindMatchingSource(DataSource, mappings)

        If mapping IsNot Nothing Then

            DataSource = CType(mapping.Target.Clone, DataSource)


            RepositoryObjectMappingHelper.MapAnsiObjects(RowSource, mapping.ObjectMappings)


            For Each cse As SqlExpression In Groupings
                RepositoryObjectMappingHelper.MapAnsiObjects(cse, mapping.ObjectMappings)
            Next

        End If
    End Sub

    Public Overrides Function Clone() As Object
        Dim da As DataSourceAggregate = MyBase.Clone()
        ' Groupings and RowSource are cloned so that Map on the copy does not rewrite the
        ' original's expressions.
        da.Groupings = Groupings.Clone
        da.RowSource = RowSource.Clone

        Return da
    End Function

    ''' <summary>
    ''' Runs the dialect's count-unique statement for one column, passing the column-level truncated
    ''' clone and the full column text, and returns the first cell of the first row as Long; a
    ''' missing row or a value not convertible to Long throws.
    ''' </summary>
    Public Shared Function GetCountUnique(ByVal source As DataSource, ByVal md As AnsiMetaDataObject) As Long
        'just a count of uniques column
        Try

            Dim acc As DataAccessFactory = source.AccessFactory
            Dim lang As SqlDialect = source.LanguageFactory

            'clean up the metadadata
            Dim mdt As AnsiMetaDataObject = md.Clone

            mdt.Truncate(AnsiMetaDataObject.Level.Column)

            Dim sql As String = lang.CountUniqueStatement(mdt.ToString, md.ToString)
            Dim ds As DataSet = acc.ExecuteCommand(sql)
            Return CType(ds.Tables(0).Rows(0).Item(0), Long)
        Catch ex As Exception

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Persists this command together with its result object in one repository call, leaving the
    ''' result out when its state is Unchanged.
    ''' </summary>
    Public Overrides Sub Persist()
        ' need to add the result
        Dim col As New RepositoryObjectCollection(Me)

        'the result table
        If InnerResult IsNot Nothing AndAlso InnerResultObject.ObjectState <> PersistanceStatus.Unchanged Then
            col.Add(InnerResultObject)
        End If

        Repository.Persist(col)

    End Sub

    ''' <summary>
    ''' Builds an unexecuted drilldown over the same source, alias and groupings. The tuple table is
    ''' a schema-only copy of Result into which the given rows are imported, so grouping values sit
    ''' in the leading columns that ExecuteDrilldown reads by index. Items of tupleRows must be
    ''' DataRows; on any error the exception is logged and Nothing is returned.
    ''' </summary>
    Public Function CreateDrilldown(ByVal description As String, ByVal tupleRows As IList) As DataSourceAggregateDrilldown
        'need to create a new datasourceAggregateDrilldown
        Try
            Dim dd As New DataSourceAggregateDrilldown

            dd.Description = description
            dd.DataSource = Me.DataSource
            dd.RowSource = RowSource
            dd.RowSourceAlias = RowSourceAlias
            dd.Groupings = Groupings

            dd.EncryptionSettings = EncryptionSettings
            dd.Repository = Repository

            Dim ds As New DataSet("Drilldown")
            'this is the collection of tupples we will use

            Dim dt As DataTable = Result.Clone
            dt.TableName = "Tuples"

            ds.Tables.Add(dt)

            dd.DrillDownTupleDataSet = ds

            'add the rows in
            Dim row As DataRow
            For Each row In tupleRows
                dt.ImportRow(row)
            Next

            Return dd

        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Table of aggregate rows; the drilldown overrides it to return its tuple rows instead.
    ''' </summary>
    Public Overridable ReadOnly Property AggregateResult() As DataTable
        Get
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Offers one map source: the current data source with every metadata object referenced by
    ''' RowSource and the groupings.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Protected Overrides ReadOnly Property MapDataSources() As List(Of DataSourceMapSource)
        Get
            Dim mapsrc As New DataSourceMapSource(Me.DataSource)

            RepositoryObjectMappingHelper.AddAnsiObjects(RowSource, mapsrc.Objects)

            For Each cse As SqlExpression In Groupings
                RepositoryObjectMappingHelper.AddAnsiObjects(cse, mapsrc.Objects)
            Next

            Dim l As New List(Of DataSourceMapSource)
            l.Add(mapsrc)
            Return l
        End Get
    End Property
End Class

''' <summary>
''' Drilldown on aggregate values, there don't need to be a sql relationship between values
''' and the parent aggregate command
''' </summary>
Public Class DataSourceAggregateDrilldown
    Inherits DataSourceAggregate

    ''' <summary>
    ''' Holds the tuple rows; DrillDownTuples, XMLWrappedDrillDownTuple and DrillDownTupleDataSet
    ''' all write this field.
    ''' </summary>
    Dim _drilldownDs As DataSet

    Sub New()
    End Sub

#Region "drilldown properies"

    ''' <summary>
    ''' Reading gives Nothing; only assignment reaches the stored tuples.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property DrillDownTuples() As DataSet
        Get
            Return Nothing
        End Get
        Set(ByVal Value As DataSet)
            _drilldownDs = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized form of the tuples: reading returns the Cerealize output; on assignment a byte
    ''' array is decoded with DeCerealize, a DataSet is stored directly, and any other value is
    ''' ignored.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property XMLWrappedDrillDownTuple() As Object
        Get
            Return Cerealize(_drilldownDs)
        End Get
        Set(ByVal Value As Object)
            Dim b() As Byte = TryCast(Value, Byte())
            If b IsNot Nothing Then
                _drilldownDs = DeCerealize(b)
            Else
                Dim ds As DataSet = TryCast(Value, DataSet)
                If ds IsNot Nothing Then
                    _drilldownDs = ds

                    TraceLog.LogTrace("xml")
                End If
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property DrillDownTupleDataSet() As DataSet
        Get
            Return _drilldownDs
        End Get
        Set(ByVal Value As DataSet)
            _drilldownDs = Value
        End Set
    End Property

#End Region

    Public Overrides Sub Execute()
        ExecuteDrilldown()
    End Sub

    ''' <summary>
    ''' build the command
    ''' </summary>
    Public Sub ExecuteDrilldown()
        Try
            ' With no tuple rows the method returns before anything is reset, so an earlier result
            ' and ErrorText remain in place.
            If DrillDownTupleDataSet.Tables(0).Rows.Count <= 0 Then Exit Sub

            'clear all the variables

            ErrorText = Nothing

            Dim acc As DataAccessFactory = DataSource.AccessFactory
            Dim lang As SqlDialect = DataSource.LanguageFactory


            'do the tuple append 
            Dim orientationHeaders As New ArrayList()

            ' Selects every column of the aliased row source, filtered below by the tuple matches.
            Dim sel As New SelectSqlStatement(DataSource)
            Dim rowSourceAliasExp As New SqlAliasExpression(RowSource, RowSourceAlias)
            sel.From.Add(rowSourceAliasExp)
            sel.SelectClause.Add(New SqlAliasedColumnExpression(lang.AllColumnsClause, rowSourceAliasExp.Alias))

            ' Each tuple row becomes an AND of per-grouping tests, and the rows are ORed. With
            ' groupings Region and Size and tuples (North, 5) and (South, null), the filter is
            ' (Region = p1 AND Size = p2) OR (Region = p3 AND Size IS NULL).
            Dim tupleMatchExp As SqlOrExpression = New SqlOrExpression()

            For Each dr As DataRow In DrillDownTupleDataSet.Tables(0).Rows

                Dim andExp As SqlAndExpression = New SqlAndExpression
                For i As Integer = 0 To Groupings.Count - 1
                    Dim oldTuple As SqlExpression = Groupings(i)
                    Dim tupleCompare As SqlExpression

                    ' Column i of the tuple row holds the value for grouping i, which relies on
                    ' the tuple table keeping the aggregate's column order.
                    Dim lastValue As Object = dr(i)
                    ' A null value needs IS NULL because an equality test against NULL matches no
                    ' row in SQL.
                    If lastValue Is Nothing OrElse lastValue Is DBNull.Value Then


                        tupleCompare = New SqlIsNullExpression(createGroupingTuple(oldTuple))
                    Else
                        ' Values go in as parameters rather than being spliced into the SQL text.
                        tupleCompare = New SqlEqualExpression(New SqlParameterExpression(lastValue), createGroupingTuple(oldTuple))

                    End If

                    andExp.Expressions.Add(tupleCompare)
                Next

                tupleMatchExp.Expressions.Add(andExp)
            Next
            sel.WhereClause = tupleMatchExp
            ExecutionStart = Now
            Dim ds As DataSet = sel.Execute()
            ExecutionEnd = Now

            'does the column renaming
            DatasetHelper.RenameNaughtyColumns(ds.Tables(0))

            Me.SetKinBySqlHash(acc, sel.ExecutedCommand)

            InnerResultObject = New CompactDataSetRepositoryObject(ds, Me)
            ResultHandle = New RepositoryObjectHandle(InnerResultObject)
        Catch ex As Exception
            ErrorText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' For a drilldown the aggregate view is the tuple rows it was built from; the fetched detail
    ''' rows are in DrilldownResult.
    ''' </summary>
    Public Overrides ReadOnly Property AggregateResult() As System.Data.DataTable
        Get
            Return DrillDownTupleDataSet.Tables(0)
        End Get
    End Property
    Public ReadOnly Property DrilldownResult() As DataTable
        Get
            Return Result
        End Get
    End Property



End Class
#End Region
