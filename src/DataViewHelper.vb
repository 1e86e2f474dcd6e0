''' <summary>
''' Formats row-count text for a view against its table. PctRows gives the visible rows as a
''' percentage of all table rows, so 25 of 200 gives "12.50%". LongRowCount prefixes that with
''' "25/200 Rows". Both fall back to "?" placeholders when the view or table is missing or the table
''' has no rows. Rows copies the underlying DataRows in view order.
''' </summary>
Public Class DataViewHelper
  Public Shared Function PctRows(ByVal dv As DataView) As String
    If Not dv Is Nothing Then
      If Not dv.Table Is Nothing Then
        If dv.Table.Rows.Count > 0 Then
          Dim pct As Double = CType(dv.Count, Double) / _
            CType(dv.Table.Rows.Count, Double) * 100.0
          Return String.Format("{0:##0.00}%", pct)
        End If
      End If
    End If
    Return "(?)%"
  End Function

  Public Shared Function LongRowCount(ByVal dv As DataView) As String
    Try
      If Not dv Is Nothing Then
        If Not dv.Table Is Nothing Then
          If dv.Table.Rows.Count > 0 Then
            Return CStr(dv.Count) + "/" + CStr(dv.Table.Rows.Count) + " Rows" & _
                         " " & PctRows(dv)

          End If
        End If
      End If
    Catch ex As Exception
    End Try
    Return "?/? Rows (?)%"
  End Function

  Public Shared Function Rows(ByVal dv As DataView) As List(Of DataRow)
    Dim result As New List(Of DataRow)
    Dim i As Integer
    For i = 0 To dv.Count - 1
      result.Add(dv.Item(i).Row)
    Next
    Return result
  End Function

End Class
