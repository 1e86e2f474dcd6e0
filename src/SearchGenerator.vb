''' <summary>
''' Marks up the search box as the user types: known attribute keys (Description, Created Month,
''' Rows ...; "_" stands for a space) are shown in blue, the rest of the text in the box's colour.
''' </summary>
Public Class SearchGenerator
    Private _rep As Repository
    Private _box As RichTextBox

    Sub New(ByVal rep As Repository, ByVal searchBox As RichTextBox)
        _rep = rep
        _box = searchBox
    End Sub

    Sub ParseSearchString()
        Dim keys As List(Of String) = SearchTermFactory.AllKnownKeySearchTerms
        Dim selStart As Integer = _box.SelectionStart
        Dim selLength As Integer = _box.SelectionLength
        _box.SelectAll()
        _box.SelectionColor = _box.ForeColor
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(_box.Text, "[^\s""=<>~]+")
            If keys.Contains(RepositorySearchAttribute.SearchTerm(m.Value.Replace("_", " "))) Then
                _box.Select(m.Index, m.Length)
                _box.SelectionColor = Color.Blue
            End If
        Next
        _box.Select(selStart, selLength)
    End Sub
End Class
