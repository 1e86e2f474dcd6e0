''' <summary>
'''  Extended DataSource object to pertain to FileSystem data stores.
''' </summary>
Public MustInherit Class FileSystemDataSource
    Inherits DataSource
    Implements IFileSystemDataSource

    ''' <summary>
    ''' Every subclass shown sets this in its constructors, and AddSearchTerms, Equals and ToString
    ''' dereference it.
    ''' </summary>
    Private _path As DataSourcePath
    Public Property DataSourcePath() As DataSourcePath Implements IFileSystemDataSource.DataSourcePath
        Get
            Return _path
        End Get
        Set(ByVal Value As DataSourcePath)
            _path = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the file path as a Path term after all the DataSource terms.
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        MyBase.AddSearchTerms(l)

        SearchTermFactory.AddTerms( _
            l, _
            SearchTermFactory.KnownKeyTerms.Path, _
            Me.DataSourcePath.Path)

        Return l
    End Function

    Public Overrides Function AddSecondarySearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        MyBase.AddSecondarySearchTerms(l)

        SearchTermFactory.AddTerms( _
            l, _
            SearchTermFactory.KnownKeyTerms.Path, _
            Me.DataSourcePath.Path)

        Return l
    End Function
    ''' <summary>
    ''' Replaces the DataSource comparison entirely, so only the path is compared.
    ''' DataSourcePath.Equals requires the same path class and an identical Path string, and fields
    ''' such as Role or Charset are ignored.
    ''' </summary>
    Public Overrides Overloads Function Equals(ByVal o As Object) As Boolean
        If TypeOf (o) Is FileSystemDataSource Then
            Dim myo As FileSystemDataSource = DirectCast(o, FileSystemDataSource)
            Return Me.DataSourcePath.Equals(myo.DataSourcePath)
        Else
            Return False
        End If
    End Function

    Public Overrides Function ToString() As String
        Return DataSourceTypeDisplayName() & ": " & Me.DataSourcePath.Path
    End Function

End Class
