''' <summary>
''' Builds a folder of the repository objects that depend on a given passphrase handle, sorted by
''' modification time and shown with the default columns. The handle is kept in a protected field so
''' that subclasses overriding Generate can use it.
''' </summary>
Public Class PassphraseClientsFolderGenerator
    Implements IRepositoryFolderGenerator

    Private _rep As Repository
    Protected PassHandle As RepositoryObjectHandle

    Public Sub New(ByVal rep As Repository, ByVal passphrase As RepositoryObjectHandle)
        _rep = rep
        PassHandle = passphrase
    End Sub

    Public Overridable Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
        ' The handle may be Nothing: ShowSourceObjects passes Nothing to list unencrypted source
        ' objects.
        Return _rep.GetParentObjectsWithPassword(Me.PassHandle)
    End Function

    Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
        Get
            Return _rep
        End Get
    End Property

    Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
        Get
            Return New RepositoryFolderDisplayColumnSortOrderCollection( _
                New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Modified.ToString))
        End Get
    End Property
    Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
        Get
            ' Uses the shared default column set rather than building its own.
            Return RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
        End Get
    End Property
End Class
