' Defines cell-highlighting rules for data grids. Each rule decides from a cell value, through
' Matches, whether its fore and back colors apply, and Enabled can switch it off. Three rules are
' given: null values, values matching a user regex, and text holding characters outside the XML
' character ranges. A typed collection holds a list of these rules. Colors are kept out of XML
' serialization and are carried as strings through SerializationHelper instead.
Imports System.Xml.Serialization

Public MustInherit Class DataGridConditionalCellStyle
  Public Enabled As Boolean = True
  ' Provides a description of why these forecolors are applied to the cell
  Private _desc As String

  ''' <summary>
  ''' Receives the raw cell value, which may be Nothing or DBNull, and returns True when this rule's
  ''' colors should be used.
  ''' </summary>
  Public MustOverride Function Matches(ByVal o As Object) As Boolean

  ' Foreground (text) color used on cells that meet these criteria
  <XmlIgnore()> _
  Public ForeColor As Color = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
  Public Overridable Property Description() As String
    Get
      Return _desc
    End Get
    Set(ByVal Value As String)
      _desc = Value
    End Set
  End Property

  ''' <summary>
  ''' ForeColor is XmlIgnore, so this string property is what an XmlSerializer writes and reads in
  ''' its place; it is also hidden from editor IntelliSense.
  ''' </summary>
  <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
  Public Property SerializedForeColor() As String
    Get
      Return SerializationHelper.SerializeColor(ForeColor)
    End Get
    Set(ByVal Value As String)
      ForeColor = SerializationHelper.DeserializeColor(Value)
    End Set
  End Property

  ' Background color used on cells that meet these criteria
  <XmlIgnore()> _
  Public BackColor As Color = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlLightLight)
  <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
  Public Property SerializedBackColor() As String
    Get
      Return SerializationHelper.SerializeColor(BackColor)
    End Get
    Set(ByVal Value As String)
      BackColor = SerializationHelper.DeserializeColor(Value)
    End Set
  End Property
End Class

Public Class DataGridDBNullCellStyle
  Inherits DataGridConditionalCellStyle
  Public Sub New()
  End Sub
  ''' <summary>
  ''' The text is fixed, and any assignment, including one from deserialization, is discarded.
  ''' </summary>
  Public Overrides Property Description() As String
    Get
      Return "Null"
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public Overrides Function Matches(ByVal o As Object) As Boolean
    If (o Is Nothing) OrElse (o Is DBNull.Value) Then
      Return True
    End If
    Return False
  End Function
End Class

Public Class DataGridRegexMatchCellStyle
  Inherits DataGridConditionalCellStyle
  Private _regex As String
  Public Sub New()
    MyBase.New()
    Me.Description = "New Regex"

  End Sub
  Public Property Regex() As String
    Get
      Return _regex
    End Get
    Set(ByVal Value As String)
      ' This call only validates the pattern: an invalid pattern throws here before _regex
      ' changes, so the previous pattern stays.
      Text.RegularExpressions.Regex.IsMatch("test string", Value)
      _regex = Value
    End Set
  End Property
  Public Overrides Function Matches(ByVal o As Object) As Boolean
    If (o Is Nothing) OrElse (o Is DBNull.Value) Then
      Return False
    End If
    ' this is a bit of a kludge
    If (o Is DataGridHelper.InternedByteArrayDescription) Then
      Return False
    End If
    ' A rule without a pattern yet matches nothing.
    If Regex Is Nothing Then
      Return False
    End If
    Return Text.RegularExpressions.Regex.IsMatch(o.ToString, Regex)
  End Function
End Class

Public Class DataGridInvalidXMLCharCellStyle
  Inherits DataGridConditionalCellStyle
  Public Sub New()
  End Sub
  Public Overrides Property Description() As String
    Get
      Return "Invalid XML Character"
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public Overrides Function Matches(ByVal o As Object) As Boolean
    If (o Is Nothing) OrElse (o Is DBNull.Value) Then
      Return False
    End If
    Dim i As Integer
    Dim c As Char
    Dim s As String = o.ToString
    ' Walks UTF-16 code units, so i is at most 65535, and characters above that arrive as
    ' surrogate pairs handled just below.
    For j As Integer = 0 To s.Length - 1
      c = s(j)
      i = Convert.ToInt32(c)
      ' A well-formed surrogate pair stands for a character in 0x10000-0x10FFFF.
      If Char.IsSurrogatePair(s, j) Then Continue For
      ' Skips the low half of a pair that was already accepted at j - 1.
      If j > 0 AndAlso Char.IsLowSurrogate(c) AndAlso Char.IsSurrogatePair(s, j - 1) Then Continue For
      If i = 9 Then Continue For
      If i = 10 Then Continue For
      If i = 13 Then Continue For
      ' For example, a lone high surrogate 0xD800 (55296) is past this range and is not part of a
      ' pair, so it reaches Return True; 0xFFFE does too.
      If i >= 32 AndAlso i <= 55295 Then Continue For
      If i >= 57344 AndAlso i <= 65533 Then Continue For
      If i >= 65536 AndAlso i <= 1114111 Then Continue For
      ' any other character is unknown to the canonical CDATA XML and is an 
      ' exception, so we return TRUE to highlight the column
      Return True
    Next
    'no exceptions found
    Return False
  End Function
End Class

Public Class DataGridConditionalCellStyleCollection
  Inherits CollectionBase
  Default Public Property Item(ByVal i As Integer) As DataGridConditionalCellStyle
    Get
      Return CType(List.Item(i), DataGridConditionalCellStyle)
    End Get
    Set(ByVal Value As DataGridConditionalCellStyle)
      List.Item(i) = Value
    End Set
  End Property
  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ByVal item As DataGridConditionalCellStyle)
    MyBase.New()
    Add(item)
  End Sub
  Public Sub Add(ByVal item As DataGridConditionalCellStyle)
    List.Add(item)
  End Sub
  Public Sub Remove(ByVal o As Object)
    List.Remove(o)
  End Sub
  Public Function IndexOf(ByVal value As Object) As Integer
    Return InnerList.IndexOf(value)
  End Function
  ''' <summary>
  ''' Inserts straight into InnerList, so CollectionBase's OnInsert hooks are not run; any index
  ''' from 0 to Count is accepted.
  ''' </summary>
  Public Sub InsertAt(ByVal index As Integer, ByVal value As Object)
    InnerList.Insert(index, value)
  End Sub
End Class
