''' <summary>
''' Implemented by objects that clone themselves and execute within a context.
''' </summary>
Public Interface IRepositoryObjectExecutable
    Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject
End Interface
