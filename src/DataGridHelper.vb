' Provides shared helpers for C1TrueDBGrid controls bound to a DataView or DataTable: default
' appearance, shortcuts for copying and selecting, moving between selected rows, and context menu
' entries for switching views and viewing byte array columns. The setup methods attach event
' handlers to the grid, and those handlers call back into the same helpers; for example Ctrl+C
' reaches CopyCellRangeToClipboard. Selection is translated between grid row positions, DataView
' bookmarks and DataTable row indices. The one piece of shared state, GridCellFormatters, colours
' every grid passed to HighlightGridCells and is saved and restored through the State property.
Imports C1.Win.C1TrueDBGrid


Public Class DataGridHelper
    Implements IVisualPropertyMemento

    ''' <summary>
    ''' Upper limit on rows times columns for automatic column sizing; larger grids keep their
    ''' current widths.
    ''' </summary>
    Public Const MaxCellCount As Integer = 1000000
    ''' <summary>
    ''' Text shown in place of byte array values in unbound columns; it is also the caption of the
    ''' byte array submenu.
    ''' </summary>
    Public Const InternedByteArrayDescription As String = "Byte Array"

    ''' <summary>
    ''' Formatter list shared by every grid that HighlightGridCells is applied to. The first enabled
    ''' formatter whose Matches accepts a cell value sets that cell's colours. Replacing the list
    ''' through State changes the colouring of every grid on its next style fetch.
    ''' </summary>
    Public Shared GridCellFormatters As New DataGridConditionalCellStyleCollection(New DataGridDBNullCellStyle)

    Public Shared Sub SetWidthsIfSensible(ByVal dg As C1TrueDBGrid)
        SetWidths(dg, MaxCellCount)
    End Sub

    ''' <summary>
    ''' Sizes columns only when the cell count fits the limit. For example, 50,000 rows by 25
    ''' columns gives 1,250,000 cells, which exceeds MaxCellCount, so the request is logged and
    ''' skipped.
    ''' </summary>
    Public Shared Sub SetWidths(ByVal dg As C1TrueDBGrid, ByVal maxCells As Integer)
        Dim cellCount As Integer = dg.RowCount * dg.Columns.Count
        If cellCount <= maxCells Then
            SetWidths(dg)
        Else
            TraceLog.Log(TraceLog.TraceEntry.Information, TraceLog.TraceDetailLevel.Trace, "Grid has over " & maxCells & " cells, ignoring auto column width request")
        End If
    End Sub

    Public Shared Sub SetWidths(ByVal dg As C1TrueDBGrid)
        ' Each column is autosized inside its own Try, so a column that fails to size does not
        ' stop the remaining columns and splits.
        For Each gridSplit As Split In dg.Splits
            For Each col As C1DisplayColumn In gridSplit.DisplayColumns
                Try
                    col.AutoSize()
                Catch ex As Exception
                End Try
            Next
        Next
    End Sub

    Public Shared Sub SetupDefaultGrid(ByVal dg As C1TrueDBGrid)
        ' Widths are computed last, after the formats and captions that change the displayed text
        ' are in place.
        AddDefaultClipboardHandlers(dg)
        AddDefaultErrorHandlers(dg)
        SetFormatDateTimeFieldsLong(dg)
        SetDataTableColumnCaptions(dg)
        SetWidths(dg, MaxCellCount)
    End Sub

    ''' <summary>
    ''' Like SetupDefaultGrid but attaches no key, mouse or error handlers, and adds conditional
    ''' highlighting.
    ''' </summary>
    Public Shared Sub SetupDefaultAppearance(ByVal dg As C1TrueDBGrid)
        SetFormatDateTimeFieldsLong(dg)
        SetDataTableColumnCaptions(dg)
        SetWidths(dg, MaxCellCount)
        HighlightGridCells(dg)
    End Sub

    Public Shared Sub SetupDefaultAppearance(ByVal dg As C1TrueDBGrid, ByVal dv As DataView)
        ' Binding comes first so that any unbound columns it inserts also receive captions, widths
        ' and highlighting.
        bindGrid(dg, dv)
        SetFormatDateTimeFieldsLong(dg)
        SetDataTableColumnCaptions(dg)
        SetWidths(dg, MaxCellCount)
        HighlightGridCells(dg)
    End Sub

    ' Add unbound columns to the grid for table columns that the grid lacks.
    Private Shared Sub bindGrid(ByVal dg As C1TrueDBGrid, ByVal dv As DataView)
        ' Grid columns are matched to table columns by DataField. Each missing table column is
        ' inserted as a String column at that table column's ordinal, so an unbound column's grid
        ' index equals its table index; UnboundFetchEvent relies on this when it reads the row
        ' value by e.Col.
        Try
            Dim newColCount As Integer
            dg.DataSource = dv
            ' The handler is removed before any early return so that rebinding never leaves a
            ' duplicate subscription; it is added back only when unbound columns were created.
            RemoveHandler dg.UnboundColumnFetch, AddressOf UnboundFetchEvent

            ' A null view, or a view without a table, still leaves the grid bound to it, but no
            ' unbound columns are added.
            If dv Is Nothing OrElse dv.Table Is Nothing Then Return

            For Each tableColumn As DataColumn In dv.Table.Columns
                Dim columnFound As Boolean = False
                For Each c1Column As C1DataColumn In dg.Columns
                    If tableColumn.ColumnName = c1Column.DataField Then
                        columnFound = True
                        Exit For
                    End If
                Next
                If Not columnFound Then
                    Dim c1Col As New C1DataColumn(tableColumn.Caption, "", GetType(String))
                    ' A table column with an empty caption falls back to its column name.
                    If c1Col.Caption = "" Then c1Col.Caption = tableColumn.ColumnName
                    dg.Columns.Insert(dv.Table.Columns.IndexOf(tableColumn), c1Col)
                    newColCount += 1
                End If
            Next

            If newColCount > 0 Then
                AddHandler dg.UnboundColumnFetch, AddressOf UnboundFetchEvent

                ' Makes every display column visible in every split, which covers the new columns
                ' and also any column that was hidden before.
                For Each s As Split In dg.Splits
                    For Each dc As C1DisplayColumn In s.DisplayColumns
                        If Not dc.Visible Then
                            dc.Visible = True
                        End If
                    Next
                Next

                ' Rebinds so the grid picks up the inserted columns; the True argument keeps the
                ' column collection built above instead of regenerating it.
                dg.Rebind(True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Supplies values for the unbound columns: Nothing when the source value is null, otherwise
    ''' the fixed byte array text, so raw bytes are never rendered. Any failure leaves the cell
    ''' value unset.
    ''' </summary>
    Private Shared Sub UnboundFetchEvent(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.UnboundColumnFetchEventArgs)
        Try
            Dim grid As C1TrueDBGrid = sender
            Dim row As Integer = e.Row

            If grid.FocusedSplit.Rows(e.Row).RowType = RowTypeEnum.DataRow Then
                row = grid.RowBookmark(e.Row)
            End If

            ' The value is looked up in the grid's DataView by e.Row and by column index e.Col;
            ' that index matches the table ordinal because bindGrid inserted the column at that
            ' position.
            If CType(grid.DataSource, DataView).Item(e.Row).Row.IsNull(e.Col) Then
                e.Value = Nothing
                Return
            End If

            e.Value = InternedByteArrayDescription

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Converts DataTable row indices to view positions with GetRowBookmarksForDataRows and selects
    ''' them, first clearing the old selection unless asked to keep it, then moves to the lowest
    ''' selected position. It is the reverse of GetSelectedDataRowIndicies.
    ''' </summary>
    Public Shared Sub IHighlightRowsSelectRows(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal indices() As Integer, ByVal retainSelection As Boolean)
        Try

            If Not retainSelection Then
                g.SelectedRows.Clear()
            End If

            For Each bookmark As Int32 In GetRowBookmarksForDataRows(g, indices)
                g.SelectedRows.Add(bookmark)
            Next

            DataGridHelper.NavigateToFirstSelectedRow(g)
        Catch ex As Exception
        End Try

    End Sub

    Public Shared Function GetSelectedDataRowIndicies(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Integer()
        ' A single shared empty array is returned when there is no binding context, no data
        ' source, or any exception.
        Static NoRowSelected(-1) As Integer
        Try
            If g.BindingContext Is Nothing Then
                Return NoRowSelected
            End If

            If g.DataSource Is Nothing Then
                Return NoRowSelected
            End If

            ' The CurrencyManager's list is the DataView the grid actually shows, so selected
            ' positions resolve against its current sort and filter before they are mapped back to
            ' table row indices.
            Dim cm As CurrencyManager = DirectCast(g.BindingContext(g.DataSource, g.DataMember), CurrencyManager)
            Dim dv As DataView = DirectCast(cm.List, DataView)

            Return DatasetHelper.FindRowIndices(dv.Table, DataGridHelper.GetSelectedDataRows(g))
        Catch ex As Exception
            Return NoRowSelected
        End Try
    End Function


    ''' <summary>
    ''' Each selected grid row is turned into a bookmark, which indexes the bound DataView; negative
    ''' bookmarks are skipped. Exceptions here propagate to the caller.
    ''' </summary>
    Public Shared Function GetSelectedDataRows(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As DataRowSelection
        Dim cm As CurrencyManager = DirectCast(g.BindingContext(g.DataSource, g.DataMember), CurrencyManager)
        Dim dv As DataView = DirectCast(cm.List, DataView)

        Dim count As Integer = g.SelectedRows.Count
        Dim selRows As New DataRowSelection
        Dim bookmark As Integer
        For idx As Integer = 0 To count - 1
            bookmark = g.RowBookmark(g.SelectedRows(idx))
            If bookmark >= 0 Then
                selRows.Add(dv.Item(bookmark).Row)
            End If
        Next

        Return selRows
    End Function

    ''' <summary>
    ''' Returns Nothing for any data source that is neither a DataView nor a DataTable.
    ''' </summary>
    Private Shared Function getTable(ByVal g As C1TrueDBGrid) As DataTable
        If TypeOf g.DataSource Is DataView Then
            Return CType(g.DataSource, DataView).Table
        ElseIf TypeOf g.DataSource Is DataTable Then
            Return CType(g.DataSource, DataTable)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Scans the bound view in order and keeps each position whose DataRow is one of the requested
    ''' rows, stopping once there are as many matches as indices. For example, indices {5, 2} on a
    ''' view sorted so that table row 5 sits at position 0 and row 2 at position 3 give {0, 3}.
    ''' Results follow view order, not input order, and rows filtered out of the view produce no
    ''' entry.
    ''' </summary>
    Public Shared Function GetRowBookmarksForDataRows(ByVal g As C1TrueDBGrid, ByVal rowIndices() As Integer) As Integer()


        Dim rows(rowIndices.Length - 1) As DataRow
        Dim tbl As DataTable = getTable(g)
        For i As Integer = 0 To rowIndices.Length - 1
            ' Every index must be valid for the table; an out of range index throws to the caller.
            rows(i) = tbl.Rows(rowIndices(i))
        Next

        Dim cm As CurrencyManager = DirectCast(g.BindingContext(g.DataSource, g.DataMember), CurrencyManager)
        Dim dvToSearch As DataView = DirectCast(cm.List, DataView)

        Dim added As Integer
        Dim nrToAdd As Integer = rowIndices.Length
        Dim rowList As New List(Of Integer)
        For i As Integer = 0 To dvToSearch.Count - 1
            Dim r As DataRow = dvToSearch(i).Row
            If Array.IndexOf(rows, r) >= 0 Then
                rowList.Add(i)
                added += 1
                If added = nrToAdd Then Exit For
            End If
        Next
        Return rowList.ToArray()
    End Function

    ''' <summary>
    ''' Returns the distinct DataColumns behind the selected grid columns, looked up by DataField. A
    ''' grid column with no matching table column adds Nothing, at most once.
    ''' </summary>
    Public Shared Function GetSelectedDataColumns(ByVal g As C1TrueDBGrid) As ArrayList
        Dim result As New ArrayList
        Dim tbl As DataTable = getTable(g)
        For Each c1col As C1DataColumn In g.SelectedCols
            Dim dataCol As DataColumn = tbl.Columns(c1col.DataField)
            If Not result.Contains(dataCol) Then result.Add(dataCol)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Sorts the selected row numbers and moves to the smallest. With nothing selected, indexing
    ''' the empty array throws and the catch leaves the current row unchanged.
    ''' </summary>
    Public Shared Sub NavigateToFirstSelectedRow(ByVal g As C1TrueDBGrid)

        Try

            Dim rowNos(g.SelectedRows.Count - 1) As Int32
            For i As Integer = 0 To rowNos.Length - 1
                rowNos(i) = g.SelectedRows(i)
            Next
            Array.Sort(rowNos)
            g.Row = rowNos(0)

        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub NavigateToNextSelectedRow(ByVal g As C1TrueDBGrid)

        Try

            Dim rowNos(g.SelectedRows.Count - 1) As Int32
            For i As Integer = 0 To rowNos.Length - 1
                rowNos(i) = g.SelectedRows(i)
            Next
            Array.Sort(rowNos)


            ' Moves to the first selected row after the current one, otherwise wraps to the
            ' smallest. With rows 7, 2 and 9 selected and the current row at 7, the sorted list 2,
            ' 7, 9 gives 9; from row 9 it wraps back to 2.
            For i As Integer = 0 To rowNos.Length - 1
                If rowNos(i) > g.Row Then
                    g.Row = rowNos(i)
                    Exit Sub
                End If
            Next

            g.Row = rowNos(0)


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds both ways of reaching NavigateToNextSelectedRow: a "Next Selection" menu entry and the
    ''' F3 key.
    ''' </summary>
    Public Shared Sub AddNavigateNextSelection(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection)
        AddNavigateNextSelectionMenuItem(dg, menuItems)
        AddNavigateNextSelectionKeyHandler(dg)
    End Sub
    Private Shared Sub AddNavigateNextSelectionMenuItem(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection)
        ' The menu item carries its grid, so one shared Click handler can serve menus on many
        ' grids.
        Dim item As New C1TrueDBGridHelperMenuItem
        item.Text = "Next Selection"
        item.Grid = dg
        AddHandler item.Click, AddressOf NavigateNextSelectionMenuItem_Click
        menuItems.Add(item)
    End Sub

    Private Shared Sub NavigateNextSelectionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As C1TrueDBGridHelperMenuItem = CType(sender, C1TrueDBGridHelperMenuItem)
        NavigateToNextSelectedRow(item.Grid)
    End Sub
    Private Shared Sub AddNavigateNextSelectionKeyHandler(ByVal g As C1TrueDBGrid)
        AddHandler g.KeyUp, AddressOf C1TDBGridKeyUpNavigateNextSelection
    End Sub

    Public Shared Sub C1TDBGridKeyUpNavigateNextSelection(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' F3 is handled on KeyUp and is marked handled only when navigation does not throw.
        If e.KeyCode = Keys.F3 Then
            Try
                DataGridHelper.NavigateToNextSelectedRow(CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid))
                e.Handled = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Shared Sub AddDefaultErrorHandlers(ByVal dg As C1TrueDBGrid)
        AddHandler dg.Error, AddressOf DataGrid_Error
    End Sub

    ''' <summary>
    ''' Grid errors are logged and marked handled, so the grid does not apply its own error
    ''' handling.
    ''' </summary>
    Private Shared Sub DataGrid_Error(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ErrorEventArgs)
        TraceLog.Log(e.Exception)
        e.Handled = True
    End Sub

    Public Shared Sub SetFormatDateTimeFieldsLong(ByVal g As C1TrueDBGrid)
        Try
            ' Display datetime columns with date and time
            For Each gridColumn As C1DataColumn In g.Columns
                If gridColumn.DataType Is GetType(DateTime) Then
                    ' Displays day, month, year and 24-hour time with seconds for every DateTime
                    ' column.
                    gridColumn.NumberFormat = "dd/MM/yyyy HH:mm:ss"
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies DataTable column captions onto the grid columns matched by DataField; it does nothing
    ''' for other kinds of data source.
    ''' </summary>
    Public Shared Sub SetDataTableColumnCaptions(ByVal g As C1TrueDBGrid)
        Try
            'First get the table Object
            Dim dt As DataTable = Nothing
            If TypeOf g.DataSource Is DataTable Then
                dt = g.DataSource
            ElseIf TypeOf g.DataSource Is DataView Then
                dt = CType(g.DataSource, DataView).Table
            Else
                Exit Sub
            End If

            If dt Is Nothing Then Exit Sub

            Dim dc As DataColumn 'A Datacolumn Object
            For Each gridColumn As C1DataColumn In g.Columns
                dc = dt.Columns(gridColumn.DataField) 'Find the matching datacolumn
                If dc Is Nothing = False Then
                    gridColumn.Caption = dc.Caption 'Copy the caption to the grid column
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

#Region " C1 True DBGrid Clipboard Copy "
    ''' <summary>
    ''' Wires Ctrl+C to copy, Ctrl+A to select all, and a click on the top-left corner to select
    ''' all.
    ''' </summary>
    Public Shared Sub AddDefaultClipboardHandlers(ByVal g As C1TrueDBGrid)
        AddKeyUpClipboardCopyHandler(g)
        AddKeyUpClipboardSelectAllHandler(g)
        AddMouseDownClipboardSelectAllHandler(g)
    End Sub
    Public Shared Sub AddKeyUpClipboardCopyHandler(ByVal g As C1TrueDBGrid)
        AddHandler g.KeyUp, AddressOf C1TDBGridKeyUpCopyHandler
    End Sub
    Public Shared Sub AddKeyUpClipboardSelectAllHandler(ByVal g As C1TrueDBGrid)
        AddHandler g.KeyUp, AddressOf C1TDBGridKeyUpSelectAllHandler
    End Sub

    Public Shared Sub AddMouseDownClipboardSelectAllHandler(ByVal g As C1TrueDBGrid)
        AddHandler g.MouseDown, AddressOf C1TDBGridMouseDownSelectAllHandler
    End Sub

    Public Shared Sub C1TDBGridKeyUpCopyHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.C AndAlso e.Control Then
            Try
                ClipboardCopySelectedCells(CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid))
                e.Handled = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Shared Sub C1TDBGridKeyUpSelectAllHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.A AndAlso e.Control Then
            Try
                SelectAllCells(CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid))
                e.Handled = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Shared Sub C1TDBGridMouseDownSelectAllHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim g As C1TrueDBGrid = CType(sender, C1TrueDBGrid)

            ' The corner is a point above the first data row and inside the record selector. For
            ' example, a click at (5, 5) qualifies when RowTop(0) is 20 and RecordSelectorWidth is
            ' 12.
            Dim isOnColumnHeader As Boolean = e.Y <= g.RowTop(0)
            Dim isOnRecordSelector As Boolean = e.X <= g.RecordSelectorWidth

            If isOnColumnHeader AndAlso isOnRecordSelector Then
                SelectAllCells(g)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub SelectAllCells(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        SelectAllCells(g, g.SplitIndex)
    End Sub

    ''' <summary>
    ''' Moves to the first row, then adds every row index in the split's Rows collection and every
    ''' visible display column to the selection. Existing selections are added to, not cleared.
    ''' </summary>
    Public Shared Sub SelectAllCells(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal split As Int32)
        Dim col As C1DisplayColumn = Nothing
        Dim i As Int32
        Dim j As Int32

        g.Bookmark = 0
        For i = 0 To g.Splits(split).Rows.Count - 1
            g.SelectedRows.Add(i)
        Next

        For j = 0 To g.Splits(split).DisplayColumns.Count - 1
            col = g.Splits(split).DisplayColumns(j)
            If col.Visible = True Then
                g.SelectedCols.Add(col.DataColumn)
            End If
        Next
    End Sub
    Public Shared Sub DeSelectAllCells(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        grid.SelectedCols.Clear()
        grid.SelectedRows.Clear()
    End Sub
    ''' <summary>
    ''' Uses the default tab and CRLF separators and no header row.
    ''' </summary>
    Public Shared Sub ClipboardCopySelectedCells(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        CopyCellRangeToClipboard(g, Nothing, Nothing, False)
    End Sub
    Public Shared Sub CopyCellRangeToClipboard(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal columnSeperator As String, ByVal lineSeperator As String, ByVal headerRow As Boolean)
        CopyCellRangeToClipboard(g, g.SplitIndex, columnSeperator, lineSeperator, headerRow)
    End Sub

    ''' <summary>
    ''' With nothing selected, only the current cell is copied. Otherwise the output columns are the
    ''' split's visible columns, narrowed to the selected ones when any are selected. The rows are
    ''' the selected rows, or every row when only columns are selected. For example, with columns A
    ''' and C selected and no rows, each grid row yields A's text, a tab and C's text, followed by
    ''' CRLF.
    ''' </summary>
    Public Shared Sub CopyCellRangeToClipboard(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal split As Integer, ByVal colSep As String, ByVal lineSep As String, ByVal headerRow As Boolean)
        Try
            If g.SelectedRows.Count = 0 AndAlso g.SelectedCols.Count = 0 Then
                CopyCurrentCellToClipboard(g)
                Exit Sub
            End If

            Dim SB As New System.Text.StringBuilder
            Dim OutputDataColumns As New List(Of C1DataColumn)

            ' In Visual Basic, Nothing compares equal to "", so a missing separator also gets the
            ' default.
            If colSep = "" Then
                colSep = Chr(9)
            End If

            If lineSep = "" Then
                lineSep = Chr(13) & Chr(10)
            End If

            Dim colCount As Integer = 0
            For Each col As C1DisplayColumn In g.Splits(split).DisplayColumns
                If col.Visible Then
                    If g.SelectedCols.Count = 0 OrElse _
                        (g.SelectedCols.Count > 0 AndAlso _
                         g.SelectedCols.IndexOf(col.DataColumn) >= 0) Then


                        OutputDataColumns.Add(col.DataColumn)
                    End If
                End If
            Next

            Dim HeaderCol As C1DataColumn
            ' The header line uses the column captions, with the same separators as the data.
            If headerRow Then
                For Each HeaderCol In OutputDataColumns
                    If colCount > 0 Then
                        SB.Append(colSep)
                    End If
                    SB.Append(HeaderCol.Caption)
                    colCount = colCount + 1
                Next
                SB.Append(lineSep)
            End If

            'Copy the selected data
            If g.SelectedRows.Count > 0 Then
                copySelectedRows(g, OutputDataColumns, colSep, lineSep, SB)
            Else
                copySelectedColumns(g, OutputDataColumns, colSep, lineSep, SB)
            End If
            ' The False argument means the text is not kept on the clipboard after the application
            ' exits.
            Clipboard.SetDataObject(SB.ToString, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub copySelectedRows(ByVal g As C1TrueDBGrid, ByVal outputDataCols As List(Of C1DataColumn), ByVal colSep As String, ByVal lineSep As String, ByVal sb As System.Text.StringBuilder)
        Dim n As Integer
        For Each n In g.SelectedRows
            copyRow(g, outputDataCols, n, colSep, sb)
            sb.Append(lineSep)
        Next
    End Sub

    Private Shared Sub copySelectedColumns(ByVal g As C1TrueDBGrid, ByVal outputDataCols As List(Of C1DataColumn), ByVal colSep As String, ByVal lineSep As String, ByVal sb As System.Text.StringBuilder)
        ' When only columns are selected, every grid row position is copied.
        For n As Integer = 0 To g.RowCount - 1
            copyRow(g, outputDataCols, n, colSep, sb)
            sb.Append(lineSep)
        Next
    End Sub

    Private Shared Sub copyRow(ByVal g As C1TrueDBGrid, ByVal outputDataCols As List(Of C1DataColumn), ByVal row As Integer, ByVal colSep As String, ByVal sb As System.Text.StringBuilder)
        ' The grid row position is converted to a bookmark so CellText reads the underlying
        ' record; a negative bookmark writes nothing for that row.
        Dim bkmk As Integer = g.RowBookmark(row)
        If bkmk < 0 Then Exit Sub

        Dim col As C1DataColumn
        Dim firstColumn As Integer
        For Each col In outputDataCols
            ' Counts the values written so the separator goes only between values.
            If firstColumn > 0 Then sb.Append(colSep)
            sb.Append(col.CellText(bkmk))
            firstColumn += 1
        Next
    End Sub

    Private Shared Sub CopyCurrentCellToClipboard(ByVal g As C1TrueDBGrid)
        Try
            ' Copies the current cell's value as its ToString text.
            Clipboard.SetDataObject(g.Item(g.Row, g.Col).ToString, False)
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region " Highlight Rows "
    ''' <summary>
    ''' Turns on per-cell style fetching for every display column and attaches the colouring
    ''' handler. Removing the handler first stops repeated calls from subscribing it twice.
    ''' </summary>
    Public Shared Sub HighlightGridCells(ByVal g As C1TrueDBGrid)
        RemoveHandler g.FetchCellStyle, AddressOf HighlightGridCells_FetchCellStyle
        For Each s As Split In g.Splits
            For Each dc As C1DisplayColumn In s.DisplayColumns
                dc.FetchStyle = True
            Next
        Next
        AddHandler g.FetchCellStyle, AddressOf HighlightGridCells_FetchCellStyle
    End Sub

    ''' <summary>
    ''' Selected rows are skipped so the selection colour still shows. For other cells the value is
    ''' read through the row's bookmark, and the first enabled formatter that matches sets both back
    ''' and fore colours. A formatter that throws is passed over and the next one is tried.
    ''' </summary>
    Private Shared Sub HighlightGridCells_FetchCellStyle(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)
        Try
            Dim g As C1TrueDBGrid = CType(sender, C1TrueDBGrid)
            Dim bmrk As Integer = g.RowBookmark(e.Row)

            For index As Integer = 0 To g.SelectedRows.Count - 1
                If g.SelectedRows(index) = e.Row Then Exit Sub
            Next

            Dim value As Object = g.Item(bmrk, e.Column.DataColumn.DataField)
            Dim formatter As DataGridConditionalCellStyle

            For Each formatter In GridCellFormatters
                Try
                    If formatter.Enabled AndAlso formatter.Matches(value) Then
                        e.CellStyle.BackColor = formatter.BackColor
                        e.CellStyle.ForeColor = formatter.ForeColor
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            Next formatter

        Catch ex As Exception
        End Try
    End Sub
#End Region


    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements IVisualPropertyMemento.StateChanging

    Public Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            ' The snapshot holds the shared formatter collection.
            Dim memento As New DataGridHelperVisualPropertyMemento
            memento.GridCellFormatters = GridCellFormatters
            Return memento
        End Get
        Set(ByVal Value As SetMemento)
            Try
                ' A value of another memento type, or a memento without formatters, leaves the
                ' current formatters in place.
                Dim memento As DataGridHelperVisualPropertyMemento = TryCast(Value, DataGridHelperVisualPropertyMemento)
                If memento Is Nothing Then Exit Property
                If memento.GridCellFormatters IsNot Nothing Then
                    DataGridHelper.GridCellFormatters = memento.GridCellFormatters
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Builds a row count label. For a DataView it shows visible rows over table rows, e.g. "40/120
    ''' Rows" when a filter keeps 40 of 120. For a DataTable it shows that table's row count,
    ''' otherwise the first split's row count, and "? Rows" on any error.
    ''' </summary>
    Public Shared Function RowCountText(ByVal g As C1TrueDBGrid) As String
        Try
            If TypeOf g.DataSource Is DataView Then
                Dim dv As DataView = CType(g.DataSource, DataView)
                Return dv.Count & "/" & dv.Table.Rows.Count & " Rows"
            ElseIf TypeOf g.DataSource Is DataTable Then
                Dim dt As DataTable = CType(g.DataSource, DataTable)
                Return dt.Rows.Count & " Rows"
            Else
                Return g.Splits(0).Rows.Count & " Rows"
            End If
        Catch ex As Exception
            Return "? Rows"
        End Try
    End Function

    ''' <summary>
    ''' Builds a "Grid" submenu whose entries switch the grid between the three DataViewEnum modes.
    ''' </summary>
    Public Shared Sub BuildGridDataViewSubMenu(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection)
        Dim mi As New C1TrueDBGridHelperMenuItem()
        mi.Text = "Grid"
        mi.Grid = dg
        AddGridDataViewMenuItems(dg, mi.MenuItems)
        menuItems.Add(mi)
    End Sub

    Public Shared Sub AddGridDataViewMenuItems(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection)
        AddGridDataViewMenuItem(dg, menuItems, DataViewEnum.Normal)
        AddGridDataViewMenuItem(dg, menuItems, DataViewEnum.Hierarchical)
        AddGridDataViewMenuItem(dg, menuItems, DataViewEnum.Form)
    End Sub

    Private Shared Sub AddGridDataViewMenuItem(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection, ByVal viewType As DataViewEnum)
        ' The enum name serves as both caption and tag, so the click handler can parse the tag
        ' back into the enum value.
        Dim dataViewCaption As String = viewType.ToString

        Dim item As New C1TrueDBGridHelperMenuItem
        item.Text = dataViewCaption
        item.Grid = dg
        item.Tag = dataViewCaption
        AddHandler item.Click, AddressOf DataViewGroupMenuItem_Click
        menuItems.Add(item)
    End Sub

    Private Shared Sub DataViewGroupMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is C1TrueDBGridHelperMenuItem Then
            Dim item As C1TrueDBGridHelperMenuItem = CType(sender, C1TrueDBGridHelperMenuItem)
            item.Grid.DataView = CType([Enum].Parse(GetType(DataViewEnum), CStr(item.Tag)), DataViewEnum)
        End If
    End Sub

    ''' <summary>
    ''' Builds a submenu with one entry per byte array column of the grid's table. It is added and
    ''' returned only when at least one such column exists; otherwise, or on error, Nothing is
    ''' returned and the menu is left unchanged.
    ''' </summary>
    Public Shared Function ConditionallyAddViewBlobSubMenu(ByVal dg As C1TrueDBGrid, ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection) As MenuItem
        Try

            Dim mi As New C1TrueDBGridHelperMenuItem()
            mi.Grid = dg
            mi.Text = InternedByteArrayDescription
            AddBlobMenuItems(mi, dg)
            If mi.IsParent Then
                menuItems.Add(mi)
                Return mi
            End If
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Obsolete()> _
    Private Shared Sub BlobSubMenu_Select(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If TypeOf sender Is C1TrueDBGridHelperMenuItem Then

                Dim subMenu As C1TrueDBGridHelperMenuItem = CType(sender, C1TrueDBGridHelperMenuItem)
                subMenu.MenuItems.Clear()
                Dim cols As DataColumnCollection = DataGridHelper.getTable(subMenu.Grid).Columns
                For Each dc As DataColumn In cols
                    If dc.DataType Is GetType(Byte()) Then
                        Dim item As New C1TrueDBGridHelperMenuItem()
                        item.Grid = subMenu.Grid
                        item.Tag = dc.ColumnName
                        item.Text = dc.ColumnName
                        AddHandler item.Click, AddressOf ViewBlobMenuItem_Click
                        subMenu.MenuItems.Add(item)
                    End If
                Next

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Existing entries are cleared first; a grid without a DataView or DataTable source gets no
    ''' entries.
    ''' </summary>
    Private Shared Sub AddBlobMenuItems(ByVal mi As MenuItem, ByVal grid As C1TrueDBGrid)
        Try
            mi.MenuItems.Clear()
            Dim table As DataTable = getTable(grid)
            If table Is Nothing Then
                Return
            End If
            Dim cols As DataColumnCollection = table.Columns
            For Each dc As DataColumn In cols
                If dc.DataType Is GetType(Byte()) Then
                    Dim item As New C1TrueDBGridHelperMenuItem()
                    item.Grid = grid
                    item.Tag = dc.ColumnName
                    item.Text = dc.ColumnName
                    AddHandler item.Click, AddressOf ViewBlobMenuItem_Click
                    mi.MenuItems.Add(item)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a byte viewer for the clicked column's value in each selected row and counts the null
    ''' values. A message appears only when every selected value was null, and with no rows selected
    ''' nothing is shown. A failure on one row does not stop the others.
    ''' </summary>
    Private Shared Sub ViewBlobMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If TypeOf sender Is C1TrueDBGridHelperMenuItem Then
                Dim item As C1TrueDBGridHelperMenuItem = CType(sender, C1TrueDBGridHelperMenuItem)
                Dim parentForm As Form = FormHelper.FindParentForm(item.Grid)
                Dim viewed As Integer
                Dim notViewed As Integer
                For Each dr As DataRow In GetSelectedDataRows(item.Grid)
                    Try
                        Dim col As DataColumn = dr.Table.Columns(CStr(item.Tag))
                        If dr.IsNull(col) Then
                            notViewed += 1
                            Continue For
                        Else
                            viewed += 1
                        End If
                        ByteViewerUserControl.ShowSimpleForm(dr, col, parentForm.MdiParent)
                    Catch ex As Exception
                    End Try
                Next
                If notViewed > 0 Then
                    If viewed = 0 Then
                        MessageBoxes.AllValuesNull()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
