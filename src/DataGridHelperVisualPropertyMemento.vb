''' <summary>
''' Holds grid cell-formatting preferences: fixed null and invalid-XML formatters, a user collection
''' of conditional styles, and a null-highlight flag. It is stored in a memento set under a constant
''' identifier whose setter ignores assignments. GetMemento looks it up by that identifier in the
''' default user visual properties and casts the result.
''' </summary>
Public Class DataGridHelperVisualPropertyMemento
  Inherits SetMemento

  Public Const FixedIdentifier As String = "DataGridHelperVisualPropertyMemento"
  Public Overrides Property Identifier() As String
    Get
      Return FixedIdentifier
    End Get
    Set(ByVal Value As String)
    End Set
  End Property

  Public Shared Function GetMemento() As DataGridHelperVisualPropertyMemento
    Return GetMemento(UserVisualProperties.DefaultProperties)
  End Function


  Private Shared Function GetMemento( _
   ByVal p As UserVisualProperties) As DataGridHelperVisualPropertyMemento
    Return CType(p.VisualProperties.GetMemento(FixedIdentifier), DataGridHelperVisualPropertyMemento)
  End Function

  Public GridCellNullFormatter As New DataGridDBNullCellStyle
  Public GridCellInvalidXMLFormatter As New DataGridInvalidXMLCharCellStyle
  Public GridCellFormatters As New DataGridConditionalCellStyleCollection
  Public HighlightNULLs As Boolean
End Class
