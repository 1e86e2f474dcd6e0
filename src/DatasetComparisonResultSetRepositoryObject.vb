''' <summary>
''' Stores one result set of a parent DatasetComparison in the repository, along with its row count,
''' the parent's identifier and a handle to a separate CompactDataSetRepositoryObject that holds the
''' table itself. That table is either supplied at construction or obtained on demand through
''' ResultContainer, which first looks the handle up in the repository and otherwise asks the parent
''' to regenerate it. While this object is still Added, saving the container is deferred, and
''' Persist saves this object before the container.
''' </summary>
Public Class DatasetComparisonResultSetRepositoryObject
    Inherits RepositoryObject
    Implements IRepositoryObjectResult

    Public ResultSet As DatasetComparison.ResultSet
    Public ResultHandle As RepositoryObjectHandle
    Public Rows As Integer

    <Obsolete("On load only!")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal parent As DatasetComparison, _
                   ByVal handle As RepositoryObjectHandle, _
                   ByVal resultSet As DatasetComparison.ResultSet, _
                   ByVal rows As Integer)
        ' Passing no table leaves the container unbuilt, so ResultContainer creates it lazily when
        ' it is first read.
        Me.New(Nothing, parent, handle, resultSet)
        Me.Rows = rows
    End Sub

    Public Sub New(ByVal dt As DataTable, _
                   ByVal parent As DatasetComparison, _
                   ByVal handle As RepositoryObjectHandle, _
                   ByVal resultSet As DatasetComparison.ResultSet)
        Me.ResultHandle = New RepositoryObjectHandle("Result")
        Me.ResultSet = resultSet
        Me.Repository = parent.Repository
        Me.ParentIdentifier = parent.Identifier
        Me.EncryptionSettings = parent.EncryptionSettings
        handle.Overwrite(Me)
        If dt IsNot Nothing Then
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            ' Here the row count comes from the supplied table, whereas the other constructor
            ' takes it as an argument.
            Me.Rows = dt.Rows.Count
            Me._resultContainer = BuildResultSet(ds)
        End If

    End Sub

    Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
        Get
            Return CType(ResultContainer, IRepositoryObjectResult).Result
        End Get
    End Property

    Private _resultContainer As RepositoryObject
    Public ReadOnly Property ResultContainer() As RepositoryObject Implements IRepositoryObjectResult.ResultContainer
        Get
            If _resultContainer Is Nothing Then
                ' The cached container comes first, then the repository lookup, and only if both
                ' fail is the table rebuilt from the parent.
                _resultContainer = Me.Repository.TryGetObject(ResultHandle)
                If _resultContainer Is Nothing Then
                    _resultContainer = BuildResultSet()
                End If
            End If
            Return Me._resultContainer
        End Get
    End Property

    Private Function BuildResultSet() As RepositoryObject
        Try
            Dim parent As DatasetComparison = CType(Me.Repository.GetObject(Me.ParentIdentifier), DatasetComparison)
            Dim ds As New DataSet
            ' The parent regenerates the table for this ResultSet, so a rebuild needs the parent
            ' to still exist under ParentIdentifier.
            ds.Tables.Add(parent.BuildResultSet(ResultSet))
            Return BuildResultSet(ds)
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try

    End Function

    Private Function BuildResultSet(ByVal ds As System.Data.DataSet) As RepositoryObject
        Try
            Dim cdsro As New CompactDataSetRepositoryObject(ds, Me)
            Me.ResultHandle.Overwrite(cdsro)
            ' While this object is still Added, the container is not saved yet; Persist saves it
            ' after this object has been saved.
            If Me.ObjectState <> PersistanceStatus.Added Then
                cdsro.Persist()
            End If
            Return cdsro
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Public Overrides Sub Persist()
        MyBase.Persist()
        ' Only a cached container that is still Added is saved here, after this object itself.
        If Me._resultContainer IsNot Nothing AndAlso Me._resultContainer.ObjectState = PersistanceStatus.Added Then
            Me._resultContainer.Persist()
        End If
    End Sub

    Overrides Function References() As RepositoryObjectHandleCollection
        Return New RepositoryObjectHandleCollection(New RepositoryObjectHandle(Me.ParentIdentifier, "Parent"))
    End Function

    Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        RepositoryObject.BasicSearchTerms(Me, l)
        ' Makes the row count searchable alongside the basic terms.
        SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Rows, Me.Rows)
        Return l
    End Function
End Class
