Imports System.Text
Imports System.Globalization
Public Class DataViewFilterHelper

  ''' <summary>Returns the Filter String for the DataTable.DefaultView.RowFilter that 
  ''' will include all values that are BETWEEN(v1, v2).</summary>
  Public Shared Function Between(ByVal v1 As DateTime, ByVal v2 As DateTime, _
     ByVal includeNull As Boolean, ByVal dc As DataColumn) As String
    Dim s As String = Between(v1, v2, dc)
    If includeNull Then
      Return String.Format("({0}) or ({1})", s, IsNull(dc))
    End If
    Return s
  End Function

  Public Shared Function Between(ByVal v1 As Double, ByVal v2 As Double, _
     ByVal includeNull As Boolean, ByVal dc As DataColumn) As String
    Dim s As String = Between(v1, v2, dc)
    If includeNull Then
      Return String.Format("({0}) or ({1})", s, IsNull(dc))
    End If
    Return s
  End Function

  Public Shared Function Between(ByVal v1 As String, ByVal v2 As String, _
     ByVal includeNull As Boolean, ByVal dc As DataColumn) As String
    Dim s As String = Between(v1, v2, dc)
    If includeNull Then
      Return String.Format("({0}) or ({1})", s, IsNull(dc))
    End If
    Return s
  End Function

  Public Shared Function Between(ByVal v1 As DateTime, ByVal v2 As DateTime, _
     ByVal dc As DataColumn) As String
    ' Both ends are inclusive. Dates are written as #date time# literals in invariant
    ' culture formats.
    Return String.Format("{0} >= #{1} {2}# and {0} <= #{3} {4}#", EscapedString(dc), _
       v1.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), v1.ToString("HH:mm:ss", CultureInfo.InvariantCulture), _
       v2.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), v2.ToString("HH:mm:ss", CultureInfo.InvariantCulture))
  End Function


  Public Shared Function Between(ByVal v1 As Double, ByVal v2 As Double, _
     ByVal dc As DataColumn) As String
    ' Both ends are inclusive, with the bounds formatted by String.Format.
    Return String.Format(CultureInfo.InvariantCulture, "{0} >= {1} and {0} <= {2}", _
    EscapedString(dc), v1, v2)
  End Function


  Public Shared Function Between(ByVal v1 As String, ByVal v2 As String, _
     ByVal dc As DataColumn) As String
    Return String.Format("{0} >= '{1}' and {0} <= '{2}'", _
     EscapedString(dc), EscapedString(v1), EscapedString(v2))
  End Function


  ''' <summary>Returns a row filter that will match a "NULL" value in the DataColumn. 
  ''' This is primarily useful when locating NULL values within a set of DataRows.</summary>
  Public Shared Function IsNull(ByVal dc As DataColumn) As String
    ' A GUID made once per process stands in for null. A row passes only when isnull substituted
    ' it, since a real value would have to equal that text.
    Static I As String = System.Guid.NewGuid.ToString
    Return String.Format("isnull({0}, '{1}') = '{1}'", EscapedString(dc), I)
  End Function

  ''' <summary>Returns an escaped version of a DataColumn name.</summary>
  ''' <remarks>Square brackets and parens are escaped with backslashes</remarks>
  Public Shared Function EscapedString(ByVal dc As DataColumn) As String
    ' Trims the name and wraps it in brackets, e.g. Price becomes [Price].
    Dim sb As New StringBuilder(dc.ColumnName.Trim)
    sb.Replace("(", "\(")
    sb.Replace(")", "\)")
    sb.Replace("[", "\[")
    sb.Replace("]", "\]")
    sb.Insert(0, "[")
    sb.Append("]")
    Return sb.ToString
  End Function

  ''' <summary>Returns an escaped version of the string provided.</summary>
  ''' <remarks>All single quotes are doubled; other characters are
  ''' kept as they are</remarks>
  Public Shared Function EscapedString(ByVal s As String) As String
    Dim sb As New StringBuilder(s)
    sb.Replace("'", "''")
    Return sb.ToString
  End Function


  ''' <summary>
  ''' Items whose ToString is "", which includes DBNull.Value, switch includeNull on instead of
  ''' adding ''.
  ''' </summary>
  Public Shared Function ValueIn( _
     ByVal values As IEnumerable, _
     ByVal includeNull As Boolean, _
     ByVal dc As DataColumn) As String
    Dim sb As New StringBuilder
    sb.AppendFormat("{0} in (", EscapedString(dc))
    Dim o As Object
    Dim s As String
    Dim first As Boolean = False
    Dim n As Integer
    For Each o In values
      s = o.ToString
      If s = "" Then
        includeNull = True
      Else
        If first Then sb.Append(", ")
        sb.Append("'")
        sb.Append(EscapedString(s))
        sb.Append("'")
        first = True
        n += 1
      End If
    Next
    ' With no non-empty items, the result is the null test or Nothing.
    If n = 0 Then
      ' if there were no non-empty items, then either 
      ' return a null matcher or nothing at all, depending on whether the filter
      ' should include NULL values, or not
      If includeNull Then Return IsNull(dc)
      return nothing
    End If
    sb.Append(")")
    If includeNull Then Return OrOperator(sb.ToString, IsNull(dc))
    Return sb.ToString
  End Function


  Public Shared Function AndOperator(ByVal f1 As String, ByVal f2 As String) As String
    Return OperatorFilter("and", f1, f2)
  End Function

  Public Shared Function OrOperator(ByVal f1 As String, ByVal f2 As String) As String
    Return OperatorFilter("or", f1, f2)
  End Function

  ''' <summary>
  ''' Empty or Nothing operands are dropped: ("a", "") gives "a", and two empty operands give
  ''' Nothing. The parentheses keep each side's own precedence.
  ''' </summary>
  Private Shared Function OperatorFilter(ByVal op As String, ByVal f1 As String, ByVal f2 As String) As String
    If (f1 <> "") AndAlso (f2 <> "") Then
      Return String.Format("({0}) {1} ({2})", f1, op, f2)
    End If
    If f1 <> "" Then Return f1
    If f2 <> "" Then Return f2
    Return Nothing
  End Function
End Class
