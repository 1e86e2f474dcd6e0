''' <summary>
''' Typed DataRow list over CollectionBase's inner untyped List: Add returns the new item's index,
''' Remove drops the first equal item, and the indexer casts on read.
''' </summary>
Public Class DataRowSelection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal item As DataRow) As Integer
        Return List.Add(item)
    End Function

    Public Sub Remove(ByVal item As DataRow)
        List.Remove(item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As DataRow
        Get
            Return CType(List.Item(index), DataRow)
        End Get
        Set(ByVal value As DataRow)
            List.Item(index) = value
        End Set
    End Property
End Class
