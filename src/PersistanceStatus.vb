''' <summary>Where a repository object stands against its stored row.</summary>
Public Enum PersistanceStatus
    Added
    Modified
    Unchanged
    Deleted
End Enum
