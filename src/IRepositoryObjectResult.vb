''' <summary>
''' Gives an object's result table and the repository object containing it.
''' </summary>
Public Interface IRepositoryObjectResult
    ReadOnly Property Result() As DataTable
    ReadOnly Property ResultContainer() As RepositoryObject
End Interface
