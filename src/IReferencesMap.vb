''' <summary>The objects an object refers to; the repository keeps them while it does.</summary>
Public Interface IReferencesMap
    Function References() As RepositoryObjectHandleCollection
End Interface
