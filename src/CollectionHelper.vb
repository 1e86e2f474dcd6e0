''' <summary>
''' Shared helpers that move a list item one slot later or earlier by swapping it with its
''' neighbour.
''' </summary>
Public Class CollectionHelper
	Public Shared Sub IncrementPosition(ByVal list As IList, ByVal index As Integer)
		Dim target As Integer

		target = index + 1
		' An item already at the last index is left where it is.
		If target < list.Count Then
			Dim tmp As Object
			tmp = list(target)
			list(target) = list(index)
			list(index) = tmp
		End If
	End Sub

	Public Shared Sub DecrementPosition(ByVal list As IList, ByVal index As Integer)
		Dim target As Integer

		' An item at index 0 is left where it is.
		If index > 0 Then
			target = index - 1
			Dim tmp As Object
			tmp = list(target)
			list(target) = list(index)
			list(index) = tmp
		End If
	End Sub
End Class 'CollectionHelper
