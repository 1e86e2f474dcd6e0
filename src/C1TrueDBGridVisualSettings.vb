' Captures a grid's column layout when it is constructed: one SplitSettings per split, each
' holding a width and data field for every display column in that split. The class is marked
' obsolete, and nothing reads the captured lists back.
Imports C1.Win.C1TrueDBGrid

#Region "Configuration Classes for C1TrueDBGridVisualPropertiesPrefsForm"
<Obsolete()> Public Class C1TrueDBGridVisualSettings
  Private Class SplitSettings
    Private cols As New List(Of DisplayColumnSettings)
    Public Sub New(ByVal s As Split)
      For Each dc As C1DisplayColumn In s.DisplayColumns
        cols.Add(New DisplayColumnSettings(dc))
      Next
    End Sub
  End Class
  Private Class DisplayColumnSettings
    Public Width As Integer
    Public DataField As String
    Public Sub New(ByVal dc As C1DisplayColumn)
      Width = dc.Width
      DataField = dc.DataColumn.DataField
    End Sub
  End Class
  Private splits As New List(Of SplitSettings)
  Public Sub New(ByVal dg As C1TrueDBGrid)
    ' Splits are recorded in the order the grid lists them.
    For Each s As Split In dg.Splits
      splits.Add(New SplitSettings(s))
    Next
  End Sub
  Public Sub RestoreLayout(ByVal dg As C1TrueDBGrid)
  End Sub
End Class
#End Region
