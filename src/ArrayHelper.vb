''' <summary>
''' Shared helpers: one renders an array as a parenthesized, comma-separated list, the other drops
''' ArrayList items beyond a given count.
''' </summary>
Public Class ArrayHelper
	Public Shared Function ToString(ByVal arr As System.Array) As String
		Dim sb As New System.Text.StringBuilder
		sb.Append("(")
		Dim i As Integer
		For i = 0 To arr.Length - 1
			If i > 0 Then
				sb.Append(", ")
			End If
			' Each element's ToString is used, so {1, 2} yields "(1, 2)" and an empty array yields
			' "()".
			sb.Append(arr.GetValue(i).ToString)
		Next
		sb.Append(")")
		Return sb.ToString
	End Function

	Public Shared Sub Trim(ByVal al As ArrayList, ByVal count As Integer)
		If al.Count > count Then
			al.RemoveRange(count, al.Count - count)
		End If
	End Sub
End Class 'ArrayHelper
