''' <summary>Builds the folder a RepositoryFolderControl shows, each time it refreshes.</summary>
Public Interface IRepositoryFolderGenerator
    ReadOnly Property Repository() As Repository
    ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection
    ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection
    Function Generate() As RepositoryFolder
End Interface
