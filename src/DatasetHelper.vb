Imports Replay.OleTextSqlDialect

Public Class DatasetHelper
  Public Enum DataColumnAggregate
    Avg = 0
    Count = 1
    Max = 2
    Min = 3
    StDev = 4
    Sum = 5
    Var = 6
  End Enum

  ''' <summary>
  ''' Returns a copy of the row values with DBNull.Value turned into Nothing. The array always has
  ''' one slot per column, so a table with no columns gives an empty array.
  ''' </summary>
  Public Shared Function DBNull2Nothing(ByVal dr As DataRow) As Object()
    Dim n As Integer = dr.ItemArray.GetLength(0) - 1
    Dim newrow(n) As Object
    Dim i As Integer
    For i = 0 To n
      If dr(i) Is DBNull.Value Then _
       newrow(i) = Nothing Else newrow(i) = dr(i)
    Next
    Return newrow
  End Function

  ''' <summary>
  ''' Only String columns are touched. Each "" is set to DBNull in place, which marks an Unchanged
  ''' row as Modified.
  ''' </summary>
  Public Shared Sub EmptyStrings2DBNull(ByVal dt As DataTable)
    Dim dc As DataColumn
    Dim i As Integer
    Dim o As Object

    For Each dc In dt.Columns
      If dc.DataType Is GetType(String) Then

        For i = 0 To dt.Rows.Count - 1
          o = dt.Rows(i)(dc)
          If o Is DBNull.Value Then Continue For
          If CType(o, String) = "" Then
            dt.Rows(i)(dc) = DBNull.Value
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Rows are matched by reference with a linear scan, costing rows × table rows. A row not found
  ''' leaves its slot at 0.
  ''' </summary>
  Public Shared Function FindRowIndices(ByVal dt As DataTable, ByVal rows As IList) As Integer()
    Dim result(rows.Count - 1) As Integer
    Dim dr As DataRow
    Dim i As Integer
    Dim row As Integer
    For row = 0 To rows.Count - 1
      dr = rows(row)
      For i = 0 To dt.Rows.Count - 1
        If dt.Rows(i) Is dr Then
          result(row) = i
          Exit For
        End If
      Next
    Next
    Return result
  End Function

  Public Shared Sub ColumnNamesToCaptions(ByVal dt As DataTable)
    Dim dc As DataColumn
    For Each dc In dt.Columns
      dc.Caption = dc.ColumnName
    Next
  End Sub

  ''' <summary>
  ''' Names become c0, c1, ... by position. Captions are not changed.
  ''' </summary>
  Public Shared Sub RenameColumns(ByVal dt As DataTable)
    Dim i As Integer
    For i = 0 To dt.Columns.Count - 1
      dt.Columns(i).ColumnName = "c" & i.ToString
    Next
  End Sub

  ''' <summary>
  ''' Each name is tried as a sort expression on an empty clone, so the check does not depend on row
  ''' count. A rejected name becomes "column" plus its 1-based position, e.g. index 2 gives
  ''' "column3". Every caption is reset to the final name.
  ''' </summary>
  Public Shared Sub RenameNaughtyColumns(ByVal dt As DataTable)
    ' we could null this out, but that wouldn't guarantee uniqueness
    ' rather we create a clone and attempt to insert the column name
    ' if a select call against the name fails, the name is invalidated
    Dim safeCheckDt As DataTable = dt.Clone
    Dim dc As DataColumn
    Dim i As Integer
    For i = 0 To safeCheckDt.Columns.Count - 1
      dc = dt.Columns(i)
      Try
        safeCheckDt.Select(Nothing, dc.ColumnName)
      Catch ex As Exception
        dc.ColumnName = "column" & (i + 1).ToString
      Finally
        dt.Columns(i).Caption = dt.Columns(i).ColumnName
      End Try
    Next
    safeCheckDt.Dispose()
  End Sub

  ''' <summary>
  ''' Returns the first free name among nameRoot, nameRoot1, nameRoot2, ... without renaming
  ''' anything. Example: with "Total" and "Total1" taken, it returns "Total2".
  ''' </summary>
  Public Shared Function SuffixDuplicateColumnName(ByVal dt As DataTable, ByVal nameRoot As String) As String
    If dt.Columns.IndexOf(nameRoot) < 0 Then Return nameRoot
    Dim s As String
    Dim i As Integer = 1
    Dim j As Integer
    Do
      s = nameRoot & i
      i += 1
      j = dt.Columns.IndexOf(s)
    Loop Until j < 0
    Return s
  End Function

  ''' <summary>
  ''' Renames dc, adding a suffix from 0 when another column holds the name. Example: "Qty" taken
  ''' gives "Qty0". This differs from SuffixDuplicateColumnName, which starts at 1.
  ''' </summary>
  Public Shared Function RenameColumnWithSubcript(ByVal dc As DataColumn, ByVal name As String) As String
    Dim dc_ As DataColumn = dc.Table.Columns(name)
    If dc_ Is dc Then
      Return name
    ElseIf dc_ Is Nothing Then
      dc.ColumnName = name
      Return name
    Else
      Dim i As Integer
      Dim startString As String = Nothing
      Do While Not dc_ Is Nothing
        startString = name & i.ToString
        dc_ = dc.Table.Columns(startString)
        i += 1
      Loop
      dc.ColumnName = startString
      Return startString
    End If
  End Function

  ''' <summary>
  ''' Values are raw, so DBNull.Value entries are included.
  ''' </summary>
  Public Shared Function ColumnAsList(ByVal dt As DataTable, ByVal col As Integer) As ArrayList
    Dim rv As New ArrayList
    Dim dr As DataRow
    For Each dr In dt.Rows
      rv.Add(dr(col))
    Next
    Return rv
  End Function

  ''' <summary>
  ''' Distinct values are stored as keys with Nothing as the value. DBNull.Value counts as one key.
  ''' </summary>
  Public Shared Function GetUniqueValues(ByVal dc As DataColumn) As IDictionary
    Dim i As New Specialized.HybridDictionary
    GetUniqueValues(i, dc, Integer.MaxValue)
    Return i
  End Function

  Public Shared Sub GetUniqueValues(ByVal dict As IDictionary, ByVal dc As DataColumn)
    GetUniqueValues(dict, dc, Integer.MaxValue)
  End Sub

  Public Shared Function GetUniqueValues(ByVal dict As IDictionary, _
     ByVal dv As DataView, ByVal dc As DataColumn) As Boolean
    If dv Is Nothing Then Return GetUniqueValues(dict, dc, Integer.MaxValue)
    Return GetUniqueValues(dict, dv, dc, Integer.MaxValue)
  End Function

  ''' <summary>
  ''' Returns False as soon as the count exceeds maxValues, leaving maxValues + 1 keys in dict;
  ''' maxValues 10 stops at the 11th distinct value. An exception also ends with the default False.
  ''' </summary>
  Public Shared Function GetUniqueValues(ByVal dict As IDictionary, _
     ByVal dc As DataColumn, ByVal maxValues As Integer) As Boolean
    Try
      Dim dt As DataTable = dc.Table
      Dim drc As DataRowCollection = dt.Rows
      Dim i As Integer
      Dim o As Object
      For i = 0 To dt.Rows.Count - 1
        o = drc(i)(dc)
        If Not dict.Contains(o) Then
          dict.Add(o, Nothing)
          If dict.Count > maxValues Then Return False
        End If
      Next
      Return True
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Only rows visible through the view are read, in view order, so the RowFilter applies.
  ''' </summary>
  Public Shared Function GetUniqueValues(ByVal dict As IDictionary, _
     ByVal dv As DataView, ByVal dc As DataColumn, ByVal maxValues As Integer) As Boolean
    Try
      Dim i As Integer
      Dim o As Object
      For i = 0 To dv.Count - 1
        o = dv(i).Row(dc)
        If Not dict.Contains(o) Then
          dict.Add(o, Nothing)
          If dict.Count > maxValues Then Return False
        End If
      Next
      Return True
    Catch ex As Exception
    End Try
  End Function

  Public Shared Function IsNumeric(ByVal dc As DataColumn) As Boolean
    Return IsNumeric(dc.DataType)
  End Function

  ''' <summary>
  ''' Only the eleven integral and floating types count. Boolean, Char, DateTime and String do not,
  ''' and a Nothing type gives TypeCode.Empty and so False.
  ''' </summary>
  Public Shared Function IsNumeric(ByVal t As Type) As Boolean
    Dim rv As Boolean
    Try
      Select Case Type.GetTypeCode(t)
        Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, _
         TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.SByte, TypeCode.UInt16, _
         TypeCode.UInt32, TypeCode.UInt64
          rv = True
      End Select
    Catch ex As Exception
      rv = False
    End Try
    Return rv
  End Function

  ''' <summary>Given a DataTable or DataView, generate a summary table that aggrements
  ''' some basic statistics by column name of the original data</summary>
  ''' <remarks>If src is neither a DataView nor DataTable, an argument exception is thrown</remarks>
  Public Shared Function GenerateSummaryTable(ByVal src As Object) As DataTable
    If TypeOf src Is DataTable Then Return GenerateSummaryTable(CType(src, DataTable))
    If TypeOf src Is DataView Then Return GenerateSummaryTable(CType(src, DataView))

    Throw New ArgumentException("Unknown source object type, must be DataTable or DataView")
  End Function

  ''' <summary>Wrapper method that calls directly into the DataTable version after 
  ''' extracting the Table and RowFilter from the view</summary>
  Public Shared Function GenerateSummaryTable(ByVal srcDv As DataView) As DataTable
    Return GenerateSummaryTable(srcDv.Table, srcDv.RowFilter)
  End Function

  ''' <summary>Wrapper overload for the main method, generates a summary table without
  ''' regard to any current row filter on the data table.</summary>
  Public Shared Function GenerateSummaryTable(ByVal srcDt As DataTable) As DataTable
    Return GenerateSummaryTable(srcDt, Nothing)
  End Function


  ''' <summary>
  ''' Names of DataTable.Compute aggregates. A clone is returned so callers cannot change the shared
  ''' static array.
  ''' </summary>
  Public Shared ReadOnly Property KnownDataTableAggregateFunctions() As String()
    Get
      Static aggfuncs As String() = New String() _
         {"Sum", "Avg", "Min", "Max", "Count", "StDev", "Var"}
      Return aggfuncs.Clone
    End Get
  End Property

  ''' <summary>Generates a Replay standard Summary Table given a specific DataTable
  ''' and row filter</summary>
  ''' <param name="srcDt">Source Data</param>
  ''' <param name="filterString">Optional row filter, or null</param>
  ''' <returns>The summary information of the src column values based on the filter</returns>
  Public Shared Function GenerateSummaryTable( _
     ByVal srcDt As DataTable, ByVal filterString As String) _
     As DataTable

    ' Static, so one dialect instance is shared by every call.
    Static K As New OleTextSqlDialect

    Try
      ' a list of DataTable.Compute methods to execute on a given column
      Dim DTCompute As String() = KnownDataTableAggregateFunctions
      ' A smaller list of funcs
      Dim minmaxcnt As String() = New String() {"Min", "Max", "Count"}
      ' Only Min and Max of a date are date-formatted. Count stays a plain number.
      Dim datemaxmin As String() = New String() {"Min", "Max"}
      Dim fActive As String()

      Dim newDt As New DataTable("Summary")
      Dim ColNameCol As DataColumn = newDt.Columns.Add("ColName", GetType(String))
      ColNameCol.Caption = "Name"
      Dim dcc As DataColumn

      Dim func As String
      ' One String column per aggregate, e.g. "SumVal" with caption "Sum", so every cell holds
      ' already formatted text.
      For Each func In DTCompute
        dcc = newDt.Columns.Add(func & "Val", GetType(String))
        dcc.Caption = func
      Next

      Dim dc As DataColumn
      Dim dr As DataRow
      Dim valFormat As String
      For Each dc In srcDt.Columns

        Try

          dr = newDt.NewRow
          dr(ColNameCol) = dc.ColumnName
          valFormat = "{0}"

          ' First, we select the aggregate functions we are interested in obtaining
          ' based on type
          If dc.DataType Is GetType(String) Then
            fActive = minmaxcnt
          ElseIf dc.DataType Is GetType(DateTime) Then
            fActive = minmaxcnt
          Else
            fActive = DTCompute
          End If

          Dim fItem As String
          Dim ColNameQ As String
          For Each fItem In fActive

            Try

              If (dc.DataType Is GetType(DateTime)) AndAlso (Array.IndexOf(datemaxmin, fItem) >= 0) Then
                valFormat = "{0:yyyy-MM-dd HH:mm:ss}"
              Else
                valFormat = "{0}"
              End If
              ' The name is quoted through the dialect before it goes into the Compute expression.
              ColNameQ = K.QuoteIdentifier(dc.ColumnName)
              ' Example: fItem "Avg" on column Price computes "Avg(<quoted Price>)" under
              ' filterString. A Nothing filter covers all rows.
              dr(fItem & "Val") = String.Format( _
                  valFormat, srcDt.Compute( _
                             String.Format("{0}({1})", fItem, ColNameQ), _
                             filterString))

            Catch ex As Exception

            End Try

          Next

          ' The row is added even when some aggregates failed.
          newDt.Rows.Add(dr)

        Catch ex As Exception
          TraceLog.Log(ex)
        End Try

      Next
      ' Marks the summary rows Unchanged.
      newDt.AcceptChanges()

      Return newDt
    Catch ex As Exception
      ' Any failure outside the per-column handling yields Nothing, so callers must allow for it.
      Return Nothing
    End Try
  End Function

  ''' <summary>Calculates a limited set of DataTable.Compute values given a DataColumn object
  ''' and the DataColumnAggregate value to determine what should be calculated</summary>
  ''' <param name="dc">DataColumn within a DataTable to use when aggregating data</param>
  ''' <param name="agg">Which aggregate function to execute</param>
  ''' <returns>Aggregate value of the DataTable calculation</returns>
  Public Shared Function GetColumnDataAggregate( _
     ByVal dc As DataColumn, ByVal agg As DataColumnAggregate) As Object
    Return GetColumnDataAggregate(Nothing, dc, agg)
  End Function


  ''' <summary>Calculates a limited set of DataTable.Compute values given a DataColumn object
  ''' and the DataColumnAggregate value to determine what should be calculated, as well 
  ''' as an (optional) DataView which contains the correct DataTable and RowFilter to be
  ''' aggregated from.</summary>
  ''' <param name="dv">DataView that contains the correct DataTable and RowFilter, or Null
  ''' if no filter is to be applied.</param>
  ''' <param name="dc">DataColumn within a DataTable to use when aggregating data</param>
  ''' <param name="agg">Which aggregate function to execute</param>
  ''' <returns>Aggregate value of the DataTable calculation</returns>
  Public Shared Function GetColumnDataAggregate( _
     ByVal dv As DataView, ByVal dc As DataColumn, ByVal agg As DataColumnAggregate) As Object
    Dim s As String = Nothing
    If Not dv Is Nothing Then s = dv.RowFilter
    ' Static, so one dialect instance is shared by every call.
    Static K As New OleTextSqlDialect
    ' The enum name becomes the function, e.g. StDev on Amount gives "StDev(<quoted Amount>)". The view
    ' only supplies the filter, and rows come from dc's table.
    Return dc.Table.Compute(String.Format("{0}({1})", agg.ToString, K.QuoteIdentifier(dc.ColumnName)), s)
  End Function
End Class
