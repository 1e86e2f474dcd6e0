''' <summary>
''' Unlike the display column collection, Add accepts duplicates. IndexOf and Remove match by
''' instance, not by Text.
''' </summary>
Public Class RepositoryFolderDisplayColumnSortOrderCollection
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, then appends the given entry, so the new
    ''' collection starts with exactly one item.
    ''' </summary>
    Public Sub New(ByVal value As RepositoryFolderDisplayColumnSortOrder)
        Me.New()
        Add(value)
    End Sub

    Public Sub Add(ByVal value As RepositoryFolderDisplayColumnSortOrder)
        List.Add(value)
    End Sub
    Default Public Property Item(ByVal index As Integer) As RepositoryFolderDisplayColumnSortOrder
        Get
            ' An index outside zero to Count minus one throws.
            Return DirectCast(List(index), RepositoryFolderDisplayColumnSortOrder)
        End Get
        Set(ByVal value As RepositoryFolderDisplayColumnSortOrder)
            List(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Later entries shift up by one; inserting X at 0 into [A, B] gives [X, A, B].
    ''' </summary>
    Public Overridable Overloads Sub Insert(ByVal index As Integer, ByVal value As RepositoryFolderDisplayColumnSortOrder)
        List.Insert(index, value)
    End Sub
    ''' <summary>
    ''' Only the first occurrence goes, so after adding the same instance twice, one copy remains.
    ''' </summary>
    Public Sub Remove(ByVal value As RepositoryFolderDisplayColumnSortOrder)
        List.Remove(value)
    End Sub
    Public Function IndexOf(ByVal item As RepositoryFolderDisplayColumnSortOrder) As Integer
        ' Gives -1 when this instance is absent, even if another entry has equal Text.
        Return List.IndexOf(item)
    End Function


End Class
