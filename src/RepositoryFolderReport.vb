''' <summary>
''' Builds a report of a folder's items, either as CSV text or as an Excel workbook through C1Excel.
''' Each public Create method walks _f.Items, fetches each object from the folder's repository and
''' hands it to a private overload of the same name. That overload writes a header, then data-source
''' and error details for DataSourceCommandBase objects, then the result table for
''' IRepositoryObjectResult objects. The CSV path accumulates text in _repCsv. The XLS path puts
''' each object on its own sheet of _xlb, styled with lazily created XLStyle objects. A folder must
''' be set, through the constructor or Folder, before either Create method is called.
''' </summary>
Public Class RepositoryFolderReport

    Private _f As RepositoryFolder
    Private _repCsv As System.Text.StringBuilder
    Private _xlb As C1.C1Excel.C1XLBook

    Public Sub New()
         
    End Sub

    Public Sub New(ByVal f As RepositoryFolder)
        Me._f = f
    End Sub

    Public Property Folder() As RepositoryFolder
        Get
            Return _f
        End Get
        Set(ByVal value As RepositoryFolder)
            Me._f = value
        End Set
    End Property

    Public Function CreateCSVReport() As String
        ' The builder is replaced on each call, so repeated reports do not accumulate; the private
        ' overload and appendCSVResult write into this same builder.
        _repCsv = New System.Text.StringBuilder

        For Each roh As RepositoryObjectHandle In _f.Items
            Try
                Dim ro As RepositoryObject = _f.Repository.GetObject(roh)

                CreateCSVReport(ro)

            Catch ex As Exception
                ' The per-object overload catches its own errors, so this note mainly records
                ' objects that GetObject could not return; the loop then continues with the next
                ' handle.
                _repCsv.Append("Unable to fetch object """ & roh.Description & """(" & roh.Identifier & ")")
                _repCsv.Append(vbNewLine)
            End Try

        Next

        Return _repCsv.ToString()
    End Function

    ''' <summary>
    ''' Each object's block ends with an empty line, which separates it from the next object's
    ''' block.
    ''' </summary>
    Private Sub CreateCSVReport(ByVal ro As RepositoryObject)
        Try
            _repCsv.Append(ro.Description & " created " & ro.CreationDate.ToString & " by " & ro.Owner)
            _repCsv.Append(vbNewLine)

            ' Cast to specalist class:
            If TypeOf ro Is DataSourceCommandBase Then
                Dim a As DataSourceCommandBase = ro

                _repCsv.Append("Data Source:, ")
                _repCsv.Append(a.DataSource.ToString)
                _repCsv.Append(vbNewLine)

                If a.ErrorText <> "" Then
                    _repCsv.Append("Error:, ")
                    _repCsv.Append(a.ErrorText)
                    _repCsv.Append(vbNewLine)
                End If
            End If

            If TypeOf ro Is IRepositoryObjectResult Then
                appendCSVResult(DirectCast(ro, IRepositoryObjectResult).Result)
            End If

            _repCsv.Append(vbNewLine)
        Catch ex As Exception
            ' Whatever the block had already appended stays in the output, followed by this note.
            _repCsv.Append("Unable to fetch results for """ & ro.Description)
            _repCsv.Append(vbNewLine)
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub appendCSVResult(ByVal dt As DataTable)
        If dt Is Nothing Then
            _repCsv.Append("No Results")
            _repCsv.Append(vbNewLine)
            Return
        End If
        ' Counts down so a comma goes only between fields; with 3 columns the count falls to 2, 1,
        ' 0 and gives "a,b,c" with no trailing comma.
        Dim colCount As Integer = dt.Columns.Count
        For Each dc As DataColumn In dt.Columns
            _repCsv.Append(csvField(dc.ColumnName))
            colCount -= 1
            If colCount > 0 Then
                _repCsv.Append(",")
            End If
        Next
        _repCsv.Append(vbNewLine)
        For Each dr As DataRow In dt.Rows
            ' Reset for every row, because the header loop and each earlier row ran the count down
            ' to 0.
            colCount = dt.Columns.Count
            For Each value As Object In dr.ItemArray
                Dim val As Object = value
                _repCsv.Append(csvField(val.ToString))
                colCount -= 1
                If colCount > 0 Then
                    _repCsv.Append(",")
                End If
            Next
            _repCsv.Append(vbNewLine)
        Next

    End Sub

    Private Function csvField(ByVal text As String) As String
        ' Text is quoted only when it contains a comma, a quote or a line break. For example, Say
        ' "hi", now becomes "Say ""hi"", now": inner quotes are doubled and the whole field is
        ' wrapped in quotes.
        If text.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then
            Return text
        End If
        Return """" & text.Replace("""", """""") & """"
    End Function

    Public Sub CreateXLSReport(ByVal filename As String)
        ' Each call starts a new book, and the cached styles are cleared because each one was
        ' created for the previous book.
        _xlb = New C1.C1Excel.C1XLBook()
        _headingStyle = Nothing
        _keyStyle = Nothing
        _valueStyle = Nothing
        _columnHeadingStyle = Nothing
        _dataStyle = Nothing

        ' Removes any sheets the new book starts with, so the saved file holds only the sheets
        ' added per object.
        _xlb.Sheets.Clear()


        For Each roh As RepositoryObjectHandle In _f.Items
            Try
                Dim ro As RepositoryObject = _f.Repository.GetObject(roh)

                CreateXLSReport(ro)

            Catch ex As Exception
                ' An object that fails is only logged and gets no sheet.
                TraceLog.Log(ex)
            End Try

        Next

        _xlb.Save(filename)

    End Sub

    Private Function sheetName(ByVal preferred As String) As String
        ' Replaces characters that Excel does not allow in sheet names with "."; for example, "Q1:
        ' sales/returns" becomes "Q1. sales.returns". The result is then cut to 31 characters, the
        ' Excel limit for sheet names.
        Static bad As Char() = New Char() {":"c, "*"c, "["c, "]"c, "/"c, "\"c, "?"c}
        Dim sname As String = preferred
        For Each c As Char In bad
            sname = sname.Replace(c, ".")
        Next

        Return StringHelper.SubString(sname, 31)
    End Function

    Private Sub CreateXLSReport(ByVal ro As RepositoryObject)
        Try

            ' Output to XLS:

            Dim s As C1.C1Excel.XLSheet = _xlb.Sheets.Add(sheetName(ro.Description))

            ' x stays 0, so everything written here goes in the first column. y is the next free
            ' row: the heading uses row 0, the data source row 1, and an error, if any, row 2.
            Dim x, y As Integer

            xlsCell(s, x, y, headingStyle, ro.Description & " created " & ro.CreationDate.ToString & " by " & ro.Owner)
            y += 1

            ' Cast to specalist class:
            If TypeOf ro Is DataSourceCommandBase Then
                Dim a As DataSourceCommandBase = ro

                xlsKeyValue(s, y, "Data Source", a.DataSource.ToString)
                y += 1

                If a.ErrorText <> "" Then
                    xlsKeyValue(s, y, "Error", a.ErrorText)
                    y += 1
                End If
            End If

            If TypeOf ro Is IRepositoryObjectResult Then
                appendXLSResult(s, y, DirectCast(ro, IRepositoryObjectResult).Result)
            End If

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' y is passed by value, so the row advances here do not reach the caller. For example, with y
    ''' = 2 and a two-row table, "Results" goes in row 2, the column names in row 3 and the data in
    ''' rows 4 and 5.
    ''' </summary>
    Private Sub appendXLSResult(ByVal sheet As C1.C1Excel.XLSheet, ByVal y As Integer, ByVal dt As DataTable)

        XlsCell(sheet, 0, y, headingStyle, "Results")
        y += 1

        If dt Is Nothing Then

            XlsCell(sheet, 0, y, "No Results")
            y += 1
            Return

        End If

        Dim x As Integer

        For Each dc As DataColumn In dt.Columns
            XlsCell(sheet, x, y, ColumnHeadingStyle(), dc.ColumnName)
            x += 1
        Next
        y += 1

        For Each dr As DataRow In dt.Rows
            x = 0
            For Each value As Object In dr.ItemArray
                Dim val As Object = value
                ' Writes the raw cell object rather than its text, unlike the CSV path, which
                ' calls ToString.
                XlsCell(sheet, x, y, DataStyle(), val)
                x += 1
            Next
            y += 1
        Next

    End Sub

#Region "STYLE ARSENAL"

    ''' <summary>
    ''' Each style is built on first use against the current _xlb and reused for every cell of that
    ''' book.
    ''' </summary>
    Private _headingStyle As C1.C1Excel.XLStyle
    Private _keyStyle As C1.C1Excel.XLStyle
    Private _valueStyle As C1.C1Excel.XLStyle
    Private _columnHeadingStyle As C1.C1Excel.XLStyle
    Private _dataStyle As C1.C1Excel.XLStyle

    Private Function headingStyle() As C1.C1Excel.XLStyle
        If _headingStyle Is Nothing Then
            _headingStyle = New C1.C1Excel.XLStyle(_xlb)
            Dim f As Font = New Font(FontFamily.GenericSansSerif, 20, FontStyle.Bold, GraphicsUnit.Point)
            _headingStyle.Font = f
        End If
        Return _headingStyle
    End Function

    Private Function keyStyle() As C1.C1Excel.XLStyle
        If _keyStyle Is Nothing Then
            _keyStyle = New C1.C1Excel.XLStyle(_xlb)
            Dim f As Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Point)
            _keyStyle.Font = f
        End If
        Return _keyStyle
    End Function

    Private Function valueStyle() As C1.C1Excel.XLStyle
        If _valueStyle Is Nothing Then
            _valueStyle = New C1.C1Excel.XLStyle(_xlb)
            Dim f As Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Point)
            _valueStyle.Font = f
        End If
        Return _valueStyle
    End Function

    Private Function columnHeadingStyle() As C1.C1Excel.XLStyle
        If _columnHeadingStyle Is Nothing Then
            _columnHeadingStyle = New C1.C1Excel.XLStyle(_xlb)
            Dim f As Font = New Font(FontFamily.GenericMonospace, 12, FontStyle.Bold, GraphicsUnit.Point)
            _columnHeadingStyle.Font = f
        End If
        Return _columnHeadingStyle
    End Function

    Private Function dataStyle() As C1.C1Excel.XLStyle
        If _dataStyle Is Nothing Then
            _dataStyle = New C1.C1Excel.XLStyle(_xlb)
            Dim f As Font = New Font(FontFamily.GenericMonospace, 10, FontStyle.Regular, GraphicsUnit.Point)
            _dataStyle.Font = f
        End If
        Return _dataStyle
    End Function

#End Region

    ''' <summary>
    ''' The sheet indexer takes the row first, so these helpers swap their column-first x, y
    ''' arguments.
    ''' </summary>
    Private Sub xlsCell(ByVal sheet As C1.C1Excel.XLSheet, ByVal x As Integer, ByVal y As Integer, ByVal value As Object)
        sheet(y, x).Value = value
    End Sub

    Private Sub xlsCell(ByVal sheet As C1.C1Excel.XLSheet, ByVal x As Integer, ByVal y As Integer, ByVal style As C1.C1Excel.XLStyle, ByVal value As Object)
        Dim c As C1.C1Excel.XLCell = sheet(y, x)
        c.Value = value
        c.Style = style
    End Sub

    ''' <summary>
    ''' Puts the key in column 0 and the value in column 1 of row y.
    ''' </summary>
    Private Sub xlsKeyValue(ByVal sheet As C1.C1Excel.XLSheet, ByVal y As Integer, ByVal key As Object, ByVal value As Object)
        Dim c As C1.C1Excel.XLCell = sheet(y, 0)
        c.Value = key
        c.Style = keyStyle()

        c = sheet(y, 1)
        c.Value = value
        c.Style = valueStyle()
    End Sub

End Class
