Imports System.Xml.Serialization

''' <summary>
''' A command run against a data source. The rows it returns are kept in a child
''' CompactDataSetRepositoryObject, named by ResultHandle and stored with the command.
''' </summary>
Public MustInherit Class DataSourceCommandBase
    Inherits RepositoryObject
    Implements IRepositoryObjectResult, IDataSourceMap

    Public DataSource As DataSource
    Public ErrorText As String
    Public ExecutionStart As DateTime
    Public ExecutionEnd As DateTime
    Public ResultHandle As RepositoryObjectHandle
    Public ExecutedCommand As String

    Sub New()
    End Sub

    Sub New(ByVal ds As DataSource)
        Me.DataSource = ds
    End Sub

    Private _innerResultObject As CompactDataSetRepositoryObject

    ''' <summary>
    ''' Read from the repository by ResultHandle on first use.
    ''' </summary>
    Protected Property InnerResultObject() As CompactDataSetRepositoryObject
        Get
            If _innerResultObject Is Nothing AndAlso ResultHandle IsNot Nothing Then
                _innerResultObject = CType(Repository.GetObject(ResultHandle), CompactDataSetRepositoryObject)
            End If
            Return _innerResultObject
        End Get
        Set(ByVal value As CompactDataSetRepositoryObject)
            _innerResultObject = value
        End Set
    End Property

    Protected ReadOnly Property InnerResult() As DataSet
        Get
            If InnerResultObject Is Nothing Then Return Nothing
            Return InnerResultObject.DataSet
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the command has not run, failed, or returned no table.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
        Get
            Try
                Return InnerResult.Tables(0)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property ResultContainer() As RepositoryObject Implements IRepositoryObjectResult.ResultContainer
        Get
            Return InnerResultObject
        End Get
    End Property

    Public Overridable Overloads Sub Execute()
        Throw New NotSupportedException(Me.GetType.Name & " does not execute on its own")
    End Sub

    ''' <summary>
    ''' Runs the statement and keeps its rows. A failure is kept in ErrorText, not thrown.
    ''' </summary>
    Protected Overloads Sub Execute(ByVal stmt As SqlStatement)
        Try
            ErrorText = Nothing
            InnerResultObject = Nothing
            ResultHandle = Nothing
            ExecutionStart = Now
            Dim ds As DataSet = stmt.Execute()
            ExecutionEnd = Now
            Dim executed As Object = stmt
            keepResult(stmt.DataAccessFactory, executed.ExecutedCommand, ds)
        Catch ex As Exception
            ErrorText = ex.Message
        End Try
    End Sub

    Protected Sub keepResult(ByVal acc As DataAccessFactory, ByVal executedSql As String, ByVal ds As DataSet)
        ExecutedCommand = executedSql
        If ds.Tables.Count > 0 Then DatasetHelper.RenameNaughtyColumns(ds.Tables(0))
        SetKinBySqlHash(acc, executedSql)
        InnerResultObject = New CompactDataSetRepositoryObject(ds, Me)
        ResultHandle = New RepositoryObjectHandle(InnerResultObject)
    End Sub

    ''' <summary>
    ''' Runs of the same SQL against the same connection share one kin.
    ''' </summary>
    Protected Sub SetKinBySqlHash(ByVal acc As DataAccessFactory, ByVal executedSql As String)
        KinIdentifier = GenerateKinIdByHash(acc.ConnectionString & ControlChars.Lf & executedSql)
    End Sub

    ''' <summary>
    ''' The command text on one line, cut to 60 characters.
    ''' </summary>
    Public Overloads Shared Function DefaultDescription(ByVal commandText As String) As String
        If commandText Is Nothing Then Return ""
        Dim s As String = System.Text.RegularExpressions.Regex.Replace(commandText, "\s+", " ").Trim
        If s.Length > 60 Then s = s.Substring(0, 57) & "..."
        Return s
    End Function

    ''' <summary>
    ''' Stores the command with its result when the result is new.
    ''' </summary>
    Public Overrides Sub Persist()
        Dim col As New RepositoryObjectCollection(Me)
        If InnerResult IsNot Nothing AndAlso InnerResultObject.ObjectState <> PersistanceStatus.Unchanged Then
            col.Add(InnerResultObject)
        End If
        Repository.Persist(col)
    End Sub

    Public Overrides Function AddSearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        MyBase.AddSearchTerms(l)
        If DataSource IsNot Nothing Then DataSource.AddSecondarySearchTerms(l)
        SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Error, ErrorText)
        If _innerResultObject IsNot Nothing AndAlso _innerResultObject.DataSet.Tables.Count > 0 Then
            SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Rows, _innerResultObject.Result.Rows.Count)
        End If
        Return l
    End Function

    ''' <summary>
    ''' The data source and the schema objects the command reads, for Map and Execute.
    ''' </summary>
    <XmlIgnore()> _
    Protected Overridable ReadOnly Property MapDataSources() As List(Of DataSourceMapSource)
        Get
            Dim l As New List(Of DataSourceMapSource)
            l.Add(New DataSourceMapSource(Me.DataSource))
            Return l
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Sources() As List(Of DataSourceMapSource) Implements IDataSourceMap.Sources
        Get
            Return MapDataSources
        End Get
    End Property
End Class
