''' <summary>
''' Lists every repository object whose type matches the data source type description, for display
''' as a folder. The constructor builds a fixed set of five display columns once. The Repository,
''' DefaultSort and DefaultDisplayColumns properties then describe how the folder that Generate
''' returns should be shown.
''' </summary>
Public Class AllDataSourceDocGenerator
    Implements IRepositoryFolderGenerator

    Private _rep As Repository
    ''' <summary>
    ''' Computed once per instance; Generate passes it to GetObjectsByType to choose which objects
    ''' belong in the folder.
    ''' </summary>
    Private _dsDesc As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(DataSource))
    Private _fixedCols As RepositoryFolderDisplayColumnCollection = New RepositoryFolderDisplayColumnCollection

    Public Sub New(ByVal rep As Repository)
        _rep = rep

        ' Columns are added in this order (description, vendor, username, catalog, path), so the
        ' display shows them in that order.
        _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Description)))
        _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Vendor)))
        _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Username)))
        _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Catalog)))
        _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Path)))
    End Sub

    Public Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
        Return _rep.GetObjectsByType(_dsDesc)
    End Function

    Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
        Get
            Return _rep
        End Get
    End Property

    Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
        Get
            ' A new collection is built on each call, sorting by the Vendor key term's name.
            Return New RepositoryFolderDisplayColumnSortOrderCollection( _
                New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Vendor.ToString))
        End Get
    End Property
    Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
        Get
            ' Returns the same collection instance on every call, so a caller that changes it
            ' changes the columns for all later callers of this generator.
            Return _fixedCols
        End Get
    End Property
End Class
