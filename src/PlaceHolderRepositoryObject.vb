''' <summary>
''' A concrete repository object with no data of its own, whose search override hands back the list
''' unchanged and adds no terms.
''' </summary>
Public Class PlaceHolderRepositoryObject
    Inherits RepositoryObject

    Sub New()
        MyBase.New()
    End Sub

#Region "Search A.P.I"

    Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As System.Collections.Generic.List(Of RepositorySearchAttribute)
        Return l
    End Function

#End Region

End Class
