''' <summary>
''' Pairs a left mapping and a right mapping and compares a row of one table with a row of another
''' through them, with nulls first and a string fallback for values that are not IComparable.
''' </summary>
Public Class DataRowComparison
	Implements ICloneable
	Public Left As DataRowItemMapping
	Public Right As DataRowItemMapping


	Public Sub New()
	End Sub
	Public Sub New(ByVal leftColName As String, ByVal rightColName As String)

		Me.Left = New DataRowColumnItemMapping(leftColName)
		Me.Right = New DataRowColumnItemMapping(rightColName)
	End Sub

	Public Function Compare(ByVal leftRow As DataRow, ByVal rightRow As DataRow) As Integer
		Dim leftObj As Object = Me.Left.Map(leftRow)
		Dim rightObj As Object = Me.Right.Map(rightRow)
		' DBNull orders before any value, and two DBNull values are equal.
		If leftObj Is DBNull.Value Then
			If rightObj Is DBNull.Value Then
				Return 0
			Else
				Return -1
			End If
		Else
			If rightObj Is DBNull.Value Then
				Return 1
			End If
		End If
		If TypeOf leftObj Is IComparable Then
			Return CType(leftObj, IComparable).CompareTo(rightObj)
		ElseIf TypeOf rightObj Is IComparable Then
			' If only the right value is IComparable, the comparison runs from the right and its
			' sign is flipped, so a right-side result of 1 becomes -1.
			Return -Math.Sign(CType(rightObj, IComparable).CompareTo(leftObj))
		Else
			Return String.Compare(leftObj.ToString(), rightObj.ToString())
		End If
	End Function

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim res As DataRowComparison = CType(MyBase.MemberwiseClone(), DataRowComparison)
		' The mappings are cloned as well, so the copy can be configured against another table
		' without changing this comparison's mappings.
		res.Left = CType(Me.Left.Clone(), DataRowItemMapping)
		res.Right = CType(Me.Right.Clone(), DataRowItemMapping)
		Return res
	End Function
End Class
