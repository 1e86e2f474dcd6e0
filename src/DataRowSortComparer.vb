''' <summary>
''' Lets Array.Sort order data rows. For each mapping in turn it maps both rows with that same
''' mapping, and the first nonzero result decides. Every call is counted in InterationCount. DBNull
''' orders before all other values, and values that are not IComparable are compared as strings.
''' </summary>
Public Class DataRowSortComparer
	Implements IComparer
	Private _maps() As DataRowItemMapping
	Private _interationCount As Long

	Public Sub New(ByVal maps() As DataRowItemMapping)
		Me._maps = maps
	End Sub
	Public Property InterationCount() As Long
		Get
			Return _interationCount
		End Get
		Set(ByVal value As Long)
			_interationCount = value
		End Set
	End Property
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
		_interationCount += 1
		Dim rowX As DataRow = CType(x, DataRow)
		Dim rowY As DataRow = CType(y, DataRow)
		Dim res As Integer
		For t As Integer = 0 To _maps.GetUpperBound(0)
			Dim map As DataRowItemMapping = _maps(t)
			Dim mapX As Object = map.Map(rowX)
			Dim mapY As Object = map.Map(rowY)

			' When both values are DBNull, res keeps the 0 left by the previous mapping, so the
			' next mapping decides.
			If mapX Is DBNull.Value Then
				If Not mapY Is DBNull.Value Then
					Return -1
				End If
			Else
				If mapY Is DBNull.Value Then
					Return 1
				End If
				If TypeOf mapX Is IComparable Then
					res = CType(mapX, IComparable).CompareTo(mapY)
				Else
					res = String.Compare(mapX.ToString(), mapY.ToString())
				End If

			End If

			If res <> 0 Then
				Return res
			End If
		Next
		Return 0
	End Function
End Class
