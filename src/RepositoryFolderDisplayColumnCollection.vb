''' <summary>
''' Keeps an ordered, serializable list of display columns on top of CollectionBase's inner List.
''' Add refuses an item that is already present, but Insert and the indexer do not check. Columns
''' can be found by instance or by text, moved by position and deep-copied. Two shared properties
''' build fresh default column sets from SearchTermFactory key terms.
''' </summary>
<Serializable()> _
Public Class RepositoryFolderDisplayColumnCollection
    Inherits CollectionBase

    ''' <summary>
    ''' List.Contains compares with Equals, which RepositoryFolderDisplayColumn does not override,
    ''' so only the same instance is refused; two separate columns with the same text are both
    ''' added.
    ''' </summary>
    Public Sub Add(ByVal value As RepositoryFolderDisplayColumn)
        If Not List.Contains(value) Then
            List.Add(value)
        End If
    End Sub

    Public Overridable Overloads Sub Insert(ByVal index As Integer, ByVal value As RepositoryFolderDisplayColumn)
        List.Insert(index, value)
    End Sub

    Default Public Property Item(ByVal index As Integer) As RepositoryFolderDisplayColumn
        Get
            Return DirectCast(List(index), RepositoryFolderDisplayColumn)
        End Get
        Set(ByVal value As RepositoryFolderDisplayColumn)
            List(index) = value
        End Set
    End Property

    Public Sub Remove(ByVal value As RepositoryFolderDisplayColumn)
        List.Remove(value)
    End Sub
    Public Sub IncrementPosition(ByVal index As Integer)
        CollectionHelper.IncrementPosition(List, index)
    End Sub
    Public Sub DecrementPosition(ByVal index As Integer)
        CollectionHelper.DecrementPosition(List, index)
    End Sub

    Public Function IndexOf(ByVal item As RepositoryFolderDisplayColumn) As Integer
        Return List.IndexOf(item)
    End Function

    ''' <summary>
    ''' Scans in order and returns the first column whose Text equals the argument, or -1 when none
    ''' does, for example on an empty collection.
    ''' </summary>
    Public Function IndexOf(ByVal text As String) As Integer
        For i As Integer = 0 To Count - 1
            If (Me(i).Text = text) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function DeepClone() As RepositoryFolderDisplayColumnCollection
        Dim c As New RepositoryFolderDisplayColumnCollection

        ' Each column is cloned, so the copies are new instances and Add keeps all of them,
        ' including duplicates by text.
        For Each rfdc As RepositoryFolderDisplayColumn In Me
            c.Add(rfdc.Clone())
        Next
        Return c
    End Function

    Public Shared ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection
        Get
            ' Assigning to the property name sets its return value. Each read builds a new
            ' collection, so callers may change the result without affecting later reads.
            DefaultDisplayColumns = New RepositoryFolderDisplayColumnCollection
            DefaultDisplayColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Description)))
            DefaultDisplayColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Created)))
            DefaultDisplayColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Owner)))
            DefaultDisplayColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Rows)))
        End Get
    End Property

    Public Shared ReadOnly Property DefaultDescDateTimeOwnerColumns() As RepositoryFolderDisplayColumnCollection
        Get
            DefaultDescDateTimeOwnerColumns = New RepositoryFolderDisplayColumnCollection
            DefaultDescDateTimeOwnerColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Description)))
            ' Unlike DefaultDisplayColumns, the creation term is split into separate date and time
            ' columns, and the rows column is left out.
            DefaultDescDateTimeOwnerColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Created, SearchTermFactory.KnownKeyDateTerms.Date)))
            DefaultDescDateTimeOwnerColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Created, SearchTermFactory.KnownKeyDateTerms.Time)))
            DefaultDescDateTimeOwnerColumns.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Owner)))
        End Get
    End Property


End Class
