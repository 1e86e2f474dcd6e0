''' <summary>
''' Holds an ordered list of row comparisons that can compare a left row with a right row, or sort
''' one table by one side's mappings. List order sets key priority in both uses. Mappings and
''' MappedRowComparer take the left or right mapping of each entry, in list order, and build the
''' comparer that SortData sorts with.
''' </summary>
Public Class ComparisonCollection
	Inherits CollectionBase
	Implements ICloneable
	Enum ComparisonSide
		Left
		Right
	End Enum

	Public Sub New()

	End Sub
	Public Sub New(ByVal col As ComparisonCollection)
		MyBase.New()
		For Each comp As DataRowComparison In col.List
			Me.List.Add(comp.Clone())
		Next
	End Sub
	''' <summary>
	''' Contains uses DataRowComparison.Equals, which that class does not override, so only the very
	''' same instance is skipped; a separate comparison on the same columns is still added.
	''' </summary>
	Public Overloads Sub Add(ByVal value As DataRowComparison)
		' Add only if not already in the collection.
		If Not (List.Contains(value)) Then
			List.Add(value)
		End If
	End Sub

	Public Overridable Overloads Sub Insert(ByVal index As Integer, ByVal value As DataRowComparison)
		' Insert value into the collection at the 
		' specified location.
		List.Insert(index, value)
	End Sub

	Default Public Property Item(ByVal index As Integer) As DataRowComparison
		Get
			' Get the value at the specified index.
			Return CType(List(index), DataRowComparison)
		End Get
		Set(ByVal value As DataRowComparison)
			' Assign the value to the specified index.
			List(index) = value
		End Set
	End Property
	Public Overloads Sub Remove(ByVal value As DataRowComparison)
		List.Remove(value)
	End Sub
	Public Function IndexOf(ByVal item As DataRowComparison) As Integer
		Return List.IndexOf(item)
	End Function
	''' <summary>
	''' Returns the first nonzero result, so earlier entries take priority; it returns 0 when every
	''' comparison agrees or the list is empty.
	''' </summary>
	Public Function Compare(ByVal leftRow As DataRow, ByVal rightRow As DataRow) As Integer
		Dim i As Integer
		For Each comp As DataRowComparison In Me
			i = comp.Compare(leftRow, rightRow)
			If i <> 0 Then
				Return i
			End If
		Next
		Return 0
	End Function

	Public Function SortData(ByVal dt As DataTable, ByVal originalPositions() As Integer, ByVal comparer As DataRowSortComparer) As DataRow()
		Dim res(dt.Rows.Count - 1) As DataRow
		For t As Integer = 0 To dt.Rows.Count - 1
			res(t) = dt.Rows(t)
		Next
		' Array.Sort moves originalPositions in step with the rows, so the caller's array ends up
		' holding each sorted row's original index; it must have one entry per row.
		Array.Sort(res, originalPositions, comparer)
		Return res
	End Function

	Public Function Mappings(ByVal which As ComparisonSide) As DataRowItemMapping()
		Dim res(Me.Count - 1) As DataRowItemMapping
		For t As Integer = 0 To Me.Count - 1
			If which = ComparisonSide.Left Then
				res(t) = Me(t).Left
			Else
				res(t) = Me(t).Right
			End If
		Next
		Return res
	End Function
	''' <summary>
	''' Sorting each side with its own mappings in list order gives the same key order that Compare
	''' applies across the two sides.
	''' </summary>
	Public Function MappedRowComparer(ByVal which As ComparisonSide) As DataRowSortComparer
		Return New DataRowSortComparer(Mappings(which))
	End Function

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim cc As ComparisonCollection = New ComparisonCollection

		For Each comp As DataRowComparison In Me.List
			cc.List.Add(comp.Clone())
		Next
		Return cc

	End Function

End Class
