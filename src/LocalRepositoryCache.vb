''' <summary>
''' Wraps a Repository so each id's lookup result is kept after its first TryGetObject call, even
''' when that result is Nothing, and reused afterwards.
''' </summary>
Public Class LocalRepositoryCache

    Private _cache As New Dictionary(Of String, RepositoryObject)
    Private _rep As Repository

    Sub New(ByVal rep As Repository)
        _rep = rep
    End Sub

    Function TryGetObject(ByVal id As String) As RepositoryObject
        Dim res As RepositoryObject = Nothing

        If Not _cache.TryGetValue(id, res) Then
            res = _rep.TryGetObject(id)
            _cache.Add(id, res)
        End If
        Return res

    End Function

End Class
