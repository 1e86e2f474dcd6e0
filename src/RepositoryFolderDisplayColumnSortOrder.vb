''' <summary>
''' Holds one sort key as a Text value plus an Ascending flag; the constructors chain, so Ascending
''' starts True and only the two-argument form changes it.
''' </summary>
Public Class RepositoryFolderDisplayColumnSortOrder
    Public Text As String
    Public Ascending As Boolean

    ''' <summary>
    ''' Sorting is ascending unless stated otherwise.
    ''' </summary>
    Public Sub New()
        Ascending = True
    End Sub

    Public Sub New(ByVal text As String)
        Me.New()
        Me.Text = text
    End Sub

    Public Sub New(ByVal text As String, ByVal sortAscending As Boolean)
        Me.New(text)
        Me.Ascending = sortAscending
    End Sub

End Class
