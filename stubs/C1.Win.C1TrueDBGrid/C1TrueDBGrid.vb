' Stand-in for ComponentOne C1TrueDBGrid, written from Replay's callers; built on DataGridView.
' Only the members that Replay's code uses are here. Rows are positions in the bound list (a
' DataView for a DataTable, DataView or DataSet + DataMember source), so Row, Bookmark,
' SelectedRows and RowBookmark all count in the same way.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>
    ''' A grid over a DataSource. Columns are C1DataColumns; one whose DataField is not a field of
    ''' the source is unbound and shows what UnboundColumnFetch gives. FetchCellStyle sets the
    ''' colours of cells in display columns whose FetchStyle is True.
    ''' </summary>
    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public Event SelChange(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event RowColChange(ByVal sender As Object, ByVal e As RowColChangeEventArgs)
        Public Event [Error](ByVal sender As Object, ByVal e As ErrorEventArgs)
        Public Event FetchCellStyle(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)
        Public Event UnboundColumnFetch(ByVal sender As Object, ByVal e As UnboundColumnFetchEventArgs)

        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _props As PropertyDescriptorCollection = PropertyDescriptorCollection.Empty
        Private ReadOnly _columns As C1DataColumnCollection
        Private ReadOnly _selectedRows As SelectedRowCollection
        Private ReadOnly _selectedCols As New List(Of C1DataColumn)
        Private ReadOnly _splits As System.Collections.ObjectModel.ReadOnlyCollection(Of Split)
        Private _row As Integer
        Private _col As Integer
        Private _lastRow As Integer = -1
        Private _lastCol As Integer = -1
        ' Above zero while this class changes the view's selection itself: those changes are not
        ' the user's, so they raise no SelChange.
        Private _quiet As Integer
        Private _allowSort As Boolean = True
        Private _ownContext As BindingContext
        Private _selectionCheckPending As Boolean
        Private _input As Integer
        Private _userChange As Boolean
        ' True while code moves the current cell: the view's selection stays as it is.
        Private _holdSelection As Boolean
        ' True while this class rebuilds the view, whose current cell then comes and goes.
        Private _binding As Boolean
        ' True after the view dropped its current cell by itself (it does when it rebuilds its rows).
        Private _cellLost As Boolean

        Public Sub New()
            _columns = New C1DataColumnCollection(Me)
            _selectedRows = New SelectedRowCollection(Me)
            _splits = New System.Collections.ObjectModel.ReadOnlyCollection(Of Split)(New Split() {New Split(Me)})
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            MultiSelect = True
            ' Replay copies to the clipboard itself (Ctrl+C on KeyUp).
            ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
        End Sub

#Region "Binding"

        ''' <summary>A DataTable, DataView or DataSet (with DataMember). Setting it, even to the
        ''' same object, builds the columns anew from the source and clears the selection.</summary>
        Public Shadows Property DataSource() As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                Reset()
            End Set
        End Property

        Public Shadows Property DataMember() As String
            Get
                Return _dataMember
            End Get
            Set(ByVal value As String)
                _dataMember = If(value, "")
                Reset()
            End Set
        End Property

        ''' <summary>Shows the source again. holdFields True keeps Columns as they are (with any
        ''' unbound columns added); False builds them anew from the source.</summary>
        Public Sub Rebind(ByVal holdFields As Boolean)
            _props = ItemProperties()
            If Not holdFields Then _columns.Load(GenerateColumns())
            BindView()
        End Sub

        Private Sub Reset()
            _selectedRows.Reset(New Integer() {})
            _selectedCols.Clear()
            _row = 0
            _col = 0
            Rebind(False)
        End Sub

        Private Function ItemProperties() As PropertyDescriptorCollection
            Dim cm As CurrencyManager = Manager()
            If cm Is Nothing Then Return PropertyDescriptorCollection.Empty
            Return cm.GetItemProperties()
        End Function

        ' One column a field, in the source's order. List-valued fields (byte arrays, child
        ' relations) get none: callers add unbound columns for them.
        Private Function GenerateColumns() As List(Of C1DataColumn)
            Dim cols As New List(Of C1DataColumn)
            For Each pd As PropertyDescriptor In _props
                If GetType(System.Collections.IList).IsAssignableFrom(pd.PropertyType) Then Continue For
                cols.Add(New C1DataColumn(pd.DisplayName, pd.Name, pd.PropertyType))
            Next
            Return cols
        End Function

        Friend Function IsBound(ByVal c As C1DataColumn) As Boolean
            Return Not String.IsNullOrEmpty(c.DataField) AndAlso _props.Find(c.DataField, False) IsNot Nothing
        End Function

        ' Makes the view show Columns. View columns whose column has gone (or whose field is no
        ' longer bound) are dropped and new columns get one at their place; the view is bound
        ' to the source anew only when the source or a bound column is new, since rebinding
        ' a big list is slow.
        Friend Sub BindView()
            Dim row As Integer = _row
            Dim col As Integer = _col
            _quiet += 1
            _binding = True
            Try
                Dim source As Object = If(Manager() Is Nothing, Nothing, _dataSource)
                Dim rebind As Boolean = MyBase.DataSource IsNot source OrElse MyBase.DataMember <> _dataMember
                For Each c As C1DataColumn In _columns
                    If BoundField(c) <> "" AndAlso Not Shows(c) Then rebind = True
                Next
                If rebind Then MyBase.DataSource = Nothing
                For i As Integer = MyBase.Columns.Count - 1 To 0 Step -1
                    Dim c As C1DataColumn = TryCast(MyBase.Columns(i).Tag, C1DataColumn)
                    If c Is Nothing OrElse c.Owner IsNot Me OrElse Not Shows(c) Then MyBase.Columns.RemoveAt(i)
                Next
                For i As Integer = 0 To _columns.Count - 1
                    Dim c As C1DataColumn = _columns(i)
                    If i < MyBase.Columns.Count AndAlso MyBase.Columns(i) Is c.GridColumn Then Continue For
                    MyBase.Columns.Insert(i, NewViewColumn(c))
                Next
                If rebind Then
                    MyBase.DataMember = _dataMember
                    MyBase.DataSource = source
                End If
                ApplySelection()
            Finally
                _binding = False
                _quiet -= 1
            End Try
            ' The view makes its first cell current when it binds; the grid keeps its own.
            RestoreCurrentCell(row, col)
        End Sub

        Private Function BoundField(ByVal c As C1DataColumn) As String
            Return If(IsBound(c), c.DataField, "")
        End Function

        ' Whether the view column made for c is in the view and shows what c should.
        Private Function Shows(ByVal c As C1DataColumn) As Boolean
            Return c.GridColumn IsNot Nothing AndAlso c.GridColumn.DataGridView Is Me AndAlso c.GridColumn.DataPropertyName = BoundField(c)
        End Function

        Private Function NewViewColumn(ByVal c As C1DataColumn) As DataGridViewColumn
            Dim gc As New DataGridViewTextBoxColumn()
            gc.Tag = c
            gc.HeaderText = c.Caption
            gc.DefaultCellStyle.Format = c.NumberFormat
            gc.Width = c.Display.Width
            gc.Visible = c.Display.Visible
            gc.DataPropertyName = BoundField(c)
            If gc.DataPropertyName = "" Then
                gc.ReadOnly = True
                gc.SortMode = DataGridViewColumnSortMode.NotSortable
            Else
                gc.SortMode = If(_allowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            End If
            c.GridColumn = gc
            Return gc
        End Function

        ' The source's CurrencyManager: the one the view uses, from the form's BindingContext;
        ' before the grid is on a form, one from a BindingContext of its own.
        Private Function Manager() As CurrencyManager
            If _dataSource Is Nothing Then Return Nothing
            Dim bc As BindingContext = BindingContext
            If bc Is Nothing Then
                If _ownContext Is Nothing Then _ownContext = New BindingContext()
                bc = _ownContext
            End If
            Try
                Return TryCast(bc(_dataSource, _dataMember), CurrencyManager)
            Catch ex As ArgumentException
                ' A DataMember that the source lacks, as while DataMember and DataSource are
                ' set one after the other: nothing to show.
                Return Nothing
            End Try
        End Function

        ''' <summary>The bound list (a DataView for Replay's sources).</summary>
        Private Function List() As System.Collections.IList
            Dim cm As CurrencyManager = Manager()
            Return If(cm Is Nothing, Nothing, cm.List)
        End Function

        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            MyBase.OnDataBindingComplete(e)
            ' The view makes its rows late when it gets a BindingContext only once it is on a form.
            ApplySelection()
        End Sub

#End Region

#Region "Columns, splits and cells"

        Public Shadows ReadOnly Property Columns() As C1DataColumnCollection
            Get
                Return _columns
            End Get
        End Property

        ''' <summary>One split, showing every column.</summary>
        Public ReadOnly Property Splits() As System.Collections.ObjectModel.ReadOnlyCollection(Of Split)
            Get
                Return _splits
            End Get
        End Property

        Public ReadOnly Property FocusedSplit() As Split
            Get
                Return _splits(0)
            End Get
        End Property

        Public ReadOnly Property SplitIndex() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>Rows in the bound list.</summary>
        Public Shadows ReadOnly Property RowCount() As Integer
            Get
                Dim l As System.Collections.IList = List()
                Return If(l Is Nothing, 0, l.Count)
            End Get
        End Property

        ''' <summary>The value of a cell: the source's raw value (DBNull for null), or for an
        ''' unbound column what UnboundColumnFetch gives.</summary>
        Default Public Shadows ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return CellValue(row, col)
            End Get
        End Property

        ''' <summary>The value of a cell; col is the DataField of a column (the first with that
        ''' DataField, so "" gives the first unbound column) or else a field of the source.</summary>
        Default Public Shadows ReadOnly Property Item(ByVal row As Integer, ByVal col As String) As Object
            Get
                For i As Integer = 0 To _columns.Count - 1
                    If _columns(i).DataField = col Then Return CellValue(row, i)
                Next
                Dim pd As PropertyDescriptor = If(String.IsNullOrEmpty(col), Nothing, _props.Find(col, False))
                If pd Is Nothing Then Throw New ArgumentException("No column has the DataField '" & col & "'.", "col")
                Return pd.GetValue(List()(row))
            End Get
        End Property

        Friend Function CellValue(ByVal row As Integer, ByVal col As Integer) As Object
            Dim c As C1DataColumn = _columns(col)
            If Not IsBound(c) Then Return FetchUnbound(row, col)
            Return _props.Find(c.DataField, False).GetValue(List()(row))
        End Function

        Friend Function CellText(ByVal row As Integer, ByVal col As Integer) As String
            Return FormatValue(CellValue(row, col), _columns(col).NumberFormat)
        End Function

        Private Shared Function FormatValue(ByVal value As Object, ByVal format As String) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Dim f As IFormattable = TryCast(value, IFormattable)
            If f IsNot Nothing AndAlso Not String.IsNullOrEmpty(format) Then Return f.ToString(format, Nothing)
            Return value.ToString()
        End Function

        Private Function FetchUnbound(ByVal row As Integer, ByVal col As Integer) As Object
            Dim e As New UnboundColumnFetchEventArgs(row, col)
            RaiseEvent UnboundColumnFetch(Me, e)
            Return e.Value
        End Function

        ''' <summary>Width of the widest of the caption and the cells' text.</summary>
        Friend Sub AutoSizeColumn(ByVal c As C1DataColumn)
            Dim col As Integer = _columns.IndexOf(c)
            Dim w As Integer = TextRenderer.MeasureText(c.Caption, If(ColumnHeadersDefaultCellStyle.Font, Font)).Width + 24
            For r As Integer = 0 To RowCount - 1
                w = Math.Max(w, TextRenderer.MeasureText(CellText(r, col), Font).Width + 8)
            Next
            c.Display.Width = w
        End Sub

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            Dim c As C1DataColumn = If(e.ColumnIndex >= 0, TryCast(MyBase.Columns(e.ColumnIndex).Tag, C1DataColumn), Nothing)
            If c IsNot Nothing AndAlso c.Owner Is Me AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < RowCount Then
                If Not IsBound(c) Then
                    e.Value = FormatValue(FetchUnbound(e.RowIndex, _columns.IndexOf(c)), c.NumberFormat)
                    e.FormattingApplied = True
                End If
                If c.Display.FetchStyle Then
                    Dim s As New Style(e.CellStyle.BackColor, e.CellStyle.ForeColor)
                    RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(e.RowIndex, c.Display, s))
                    e.CellStyle.BackColor = s.BackColor
                    e.CellStyle.ForeColor = s.ForeColor
                End If
            End If
            MyBase.OnCellFormatting(e)
        End Sub

#End Region

#Region "Current cell"

        ''' <summary>The current row (a position in the bound list).</summary>
        Public Property Row() As Integer
            Get
                Return _row
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= RowCount Then Throw New ArgumentOutOfRangeException("value", value, "No such row.")
                _row = value
                MoveCurrentCell()
            End Set
        End Property

        ''' <summary>The current column (an index in Columns).</summary>
        Public Property Col() As Integer
            Get
                Return _col
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= _columns.Count Then Throw New ArgumentOutOfRangeException("value", value, "No such column.")
                _col = value
                MoveCurrentCell()
            End Set
        End Property

        ''' <summary>The current row's position in the bound list: the same as Row.</summary>
        Public Property Bookmark() As Integer
            Get
                Return Row
            End Get
            Set(ByVal value As Integer)
                Row = value
            End Set
        End Property

        ''' <summary>The list position of a row, or -1 when there is no such row.</summary>
        Public Function RowBookmark(ByVal row As Integer) As Integer
            If row >= 0 AndAlso row < RowCount Then Return row
            Return -1
        End Function

        Private Sub MoveCurrentCell()
            If _row < MyBase.Rows.Count AndAlso _col < MyBase.Columns.Count Then
                Dim c As Integer = _col
                If Not MyBase.Columns(c).Visible Then
                    Dim first As DataGridViewColumn = MyBase.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
                    c = If(first Is Nothing, -1, first.Index)
                End If
                If c >= 0 Then
                    ' The view clears its selection when its current cell moves; code moving
                    ' the current row keeps the selection, so the view is held meanwhile.
                    _quiet += 1
                    _holdSelection = True
                    Try
                        CurrentCell = MyBase.Rows(_row).Cells(c)
                    Finally
                        _holdSelection = False
                        _quiet -= 1
                    End Try
                End If
            End If
            CheckRowColChange()
        End Sub

        Private Sub RestoreCurrentCell(ByVal row As Integer, ByVal col As Integer)
            _row = Math.Max(0, Math.Min(row, RowCount - 1))
            _col = Math.Max(0, Math.Min(col, _columns.Count - 1))
            MoveCurrentCell()
        End Sub

        ' When the view rebuilds its rows by itself (say, when a field of the source is renamed),
        ' it drops its current cell and then makes a cell of the first column current: the grid
        ' keeps its own current cell, as it does across a rebind.
        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If _binding Then Return
            Dim p As Point = CurrentCellAddress
            If p.X < 0 Then
                _cellLost = True
            ElseIf _cellLost AndAlso _input = 0 Then
                _cellLost = False
                RestoreCurrentCell(_row, _col)
                Return
            ElseIf p.Y >= 0 AndAlso p.Y < RowCount Then
                _cellLost = False
                _row = p.Y
                _col = p.X
            End If
            CheckRowColChange()
        End Sub

        Private Sub CheckRowColChange()
            If _dataView = DataViewEnum.Form Then ShowRecord()
            If _row <> _lastRow OrElse _col <> _lastCol Then
                _lastRow = _row
                _lastCol = _col
                RaiseEvent RowColChange(Me, New RowColChangeEventArgs())
            End If
        End Sub

        ''' <summary>The cell under a point of the grid (client coordinates); False when the
        ''' point is not on a data cell.</summary>
        Public Function CellContaining(ByVal x As Integer, ByVal y As Integer, ByRef row As Integer, ByRef col As Integer) As Boolean
            Dim h As HitTestInfo = HitTest(x, y)
            row = h.RowIndex
            col = h.ColumnIndex
            Return h.Type = DataGridViewHitTestType.Cell AndAlso h.RowIndex < RowCount
        End Function

        ''' <summary>Top (client y) of a row, counted from the first row shown: RowTop(0) is where
        ''' the data area starts, below the column headers.</summary>
        Public Function RowTop(ByVal row As Integer) As Integer
            Dim first As Integer = FirstDisplayedScrollingRowIndex
            If first >= 0 AndAlso first + row < MyBase.Rows.Count Then
                Dim rc As Rectangle = GetRowDisplayRectangle(first + row, False)
                If rc.Height > 0 Then Return rc.Top
            End If
            Return If(ColumnHeadersVisible, ColumnHeadersHeight, 0) + row * RowTemplate.Height
        End Function

        ''' <summary>Width of the row headers (record selectors), 0 when hidden.</summary>
        Public ReadOnly Property RecordSelectorWidth() As Integer
            Get
                Return If(RowHeadersVisible, RowHeadersWidth, 0)
            End Get
        End Property

#End Region

#Region "New row"

        ' Mono's view adds an item to the list as soon as its current cell enters the new-row
        ' line, and again each time an edit in the row being added ends. Here the line adds
        ' nothing until the user edits one of its cells: then the list gets a new item, shown in
        ' a row above a fresh new-row line, and the edit goes to that row.
        Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        End Sub

        ' Mono's view moves the list to the row it makes current, and follows the list when it
        ' moves. The new-row line has no item: the list would stop at its last item and the view
        ' follow it there, so the list is put on its last item first.
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            If rowIndex >= 0 AndAlso rowIndex = NewRowIndex Then
                Dim cm As CurrencyManager = Manager()
                If cm IsNot Nothing AndAlso cm.Count > 0 Then cm.Position = cm.Count - 1
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            Dim cm As CurrencyManager = Manager()
            If e.RowIndex <> NewRowIndex OrElse cm Is Nothing Then
                MyBase.OnCellBeginEdit(e)
                Return
            End If
            e.Cancel = True
            Dim item As Object
            _binding = True
            Try
                MyBase.AllowUserToAddRows = False
                cm.AddNew()
                item = cm.Current
                cm.EndCurrentEdit()
                ' Mono's view shows an added item a second time once its addition is ended.
                cm.Refresh()
                MyBase.AllowUserToAddRows = True
            Finally
                _binding = False
            End Try
            CurrentCell = MyBase.Rows(cm.List.IndexOf(item)).Cells(e.ColumnIndex)
            BeginEdit(True)
        End Sub

        ' Leaving the grid (for a button, say) ends the cell's edit, so its value is in the source
        ' before the button's code commits it.
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If IsCurrentCellInEditMode Then EndEdit(DataGridViewDataErrorContexts.LeaveControl)
            MyBase.OnLeave(e)
        End Sub

#End Region

#Region "Data view"

        Private _dataView As DataViewEnum = DataViewEnum.Normal
        ' The form view: a list of the current record's fields, and a scroll bar through the records.
        Private _formView As Panel
        Private _fields As ListView
        Private _records As VScrollBar

        ''' <summary>Normal shows the table; Form shows the current record as column name / value
        ''' pairs and follows the current row. Hierarchical shows the table too: no source the
        ''' program binds has relations, so there are no child rows to show.</summary>
        Public Property DataView() As DataViewEnum
            Get
                Return _dataView
            End Get
            Set(ByVal value As DataViewEnum)
                _dataView = value
                ShowRecord()
            End Set
        End Property

        Private Sub ShowRecord()
            If _dataView <> DataViewEnum.Form Then
                If _formView IsNot Nothing Then _formView.Visible = False
                Return
            End If
            If _formView Is Nothing Then
                _fields = New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True}
                _fields.Columns.Add("Column", 150)
                _fields.Columns.Add("Value", 300)
                _records = New VScrollBar With {.Dock = DockStyle.Right, .LargeChange = 1}
                AddHandler _records.ValueChanged, Sub() If _records.Value <> _row Then Row = _records.Value
                _formView = New Panel()
                _formView.Controls.AddRange(New Control() {_fields, _records})
                Controls.Add(_formView)
            End If
            _fields.ContextMenu = ContextMenu
            _fields.BeginUpdate()
            _fields.Items.Clear()
            For i As Integer = 0 To If(_row < RowCount, _columns.Count - 1, -1)
                If _columns(i).Display.Visible Then _fields.Items.Add(New ListViewItem(New String() {_columns(i).Caption, CellText(_row, i)}))
            Next
            _fields.EndUpdate()
            _records.Maximum = Math.Max(0, RowCount - 1)
            _records.Value = Math.Min(_row, _records.Maximum)
            _formView.Bounds = ClientRectangle
            _formView.Visible = True
            _formView.BringToFront()
        End Sub

        ' The view lays out no docked controls of its own, so the form view follows its size here.
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _formView IsNot Nothing Then _formView.Bounds = ClientRectangle
        End Sub

#End Region

#Region "Selection"

        ''' <summary>Selected rows (list positions). Code may Add and Clear; the user's row
        ''' selection (row headers) shows here too.</summary>
        Public Shadows ReadOnly Property SelectedRows() As SelectedRowCollection
            Get
                Return _selectedRows
            End Get
        End Property

        ''' <summary>Selected columns, kept by code.</summary>
        Public ReadOnly Property SelectedCols() As List(Of C1DataColumn)
            Get
                Return _selectedCols
            End Get
        End Property

        ' Makes the view's selection show SelectedRows.
        Friend Sub ApplySelection()
            _quiet += 1
            Try
                Dim shown(MyBase.SelectedRows.Count - 1) As DataGridViewRow
                MyBase.SelectedRows.CopyTo(shown, 0)
                For Each r As DataGridViewRow In shown
                    If Not _selectedRows.Contains(r.Index) Then r.Selected = False
                Next
                For Each r As Integer In _selectedRows
                    SelectViewRow(r)
                Next
            Finally
                _quiet -= 1
            End Try
        End Sub

        Friend Sub SelectViewRow(ByVal r As Integer)
            If r < 0 OrElse r >= MyBase.Rows.Count OrElse r >= RowCount Then Return
            If MyBase.Rows(r).Selected Then Return
            _quiet += 1
            Try
                MyBase.Rows(r).Selected = True
            Finally
                _quiet -= 1
            End Try
        End Sub

        ' The grid selects whole rows only: a click on a cell makes it current without
        ' selecting it, so the cell keeps the colours FetchCellStyle gives it.
        Protected Overrides Sub SetSelectedCellCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal selected As Boolean)
            If selected OrElse _holdSelection Then Return
            MyBase.SetSelectedCellCore(columnIndex, rowIndex, selected)
        End Sub

        Protected Overrides Sub SetSelectedRowCore(ByVal rowIndex As Integer, ByVal selected As Boolean)
            If _holdSelection Then Return
            MyBase.SetSelectedRowCore(rowIndex, selected)
        End Sub

        ' The view's selection changes through the user's clicks and keys, and also by itself
        ' (it clears it when it binds, when its current cell moves, when it is first shown).
        ' One click comes as several steps (rows deselected one by one, then the new one
        ' selected), so the check waits until the message is over. Then a change the user made
        ' goes into SelectedRows and SelChange is raised once (a handler that sets Cancel puts
        ' the former selection back); any other change is undone, so the view shows
        ' SelectedRows as code left it.
        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            If _quiet > 0 OrElse Not IsHandleCreated OrElse Disposing Then Return
            If _input > 0 Then _userChange = True
            If _selectionCheckPending Then Return
            _selectionCheckPending = True
            BeginInvoke(New MethodInvoker(AddressOf CheckSelection))
        End Sub

        Private Sub CheckSelection()
            Dim byUser As Boolean = _userChange
            _selectionCheckPending = False
            _userChange = False
            If IsDisposed OrElse Disposing Then Return
            If Not byUser Then
                ApplySelection()
                Return
            End If
            Dim rows As List(Of Integer) = ViewSelectedRows()
            If _selectedRows.SameAs(rows) Then Return
            Dim former As New List(Of Integer)(_selectedRows)
            _selectedRows.Reset(rows)
            Dim args As New CancelEventArgs()
            RaiseEvent SelChange(Me, args)
            If args.Cancel Then
                _selectedRows.Reset(former)
                ApplySelection()
            End If
        End Sub

        ' Keys and mouse buttons, wheel and moves: _input is above zero while the view handles one.
        Protected Overrides Sub WndProc(ByRef m As Message)
            Dim input As Boolean = (m.Msg >= &H100 AndAlso m.Msg <= &H109) OrElse (m.Msg >= &H200 AndAlso m.Msg <= &H20E)
            If input Then _input += 1
            Try
                MyBase.WndProc(m)
            Finally
                If input Then _input -= 1
            End Try
        End Sub

        ' Navigation keys reach the view before its WndProc.
        Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
            _input += 1
            Try
                Return MyBase.PreProcessMessage(msg)
            Finally
                _input -= 1
            End Try
        End Function

        Private Function ViewSelectedRows() As List(Of Integer)
            Dim rows As New List(Of Integer)
            Dim count As Integer = RowCount
            For Each r As DataGridViewRow In MyBase.SelectedRows
                If r.Index >= 0 AndAlso r.Index < count Then rows.Add(r.Index)
            Next
            rows.Sort()
            Return rows
        End Function

#End Region

#Region "Errors"

        ' A data error of the view (say, a bad value typed into a cell) raises Error; one that no
        ' handler marks Handled goes to the view's own handling.
        Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
            Dim args As New ErrorEventArgs(e.Exception)
            RaiseEvent [Error](Me, args)
            If args.Handled Then
                e.ThrowException = False
                Return
            End If
            MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
        End Sub

#End Region

#Region "Settings"

        Public Property AllowAddNew() As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property AllowDelete() As Boolean
            Get
                Return AllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToDeleteRows = value
            End Set
        End Property

        Public Property AllowUpdate() As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        ''' <summary>Whether a click on a column header sorts by that column.</summary>
        Public Property AllowSort() As Boolean
            Get
                Return _allowSort
            End Get
            Set(ByVal value As Boolean)
                _allowSort = value
                For Each c As C1DataColumn In _columns
                    If c.GridColumn IsNot Nothing AndAlso IsBound(c) Then
                        c.GridColumn.SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                    End If
                Next
            End Set
        End Property

        ' Accepted and kept; they change nothing in this stand-in.
        Public Property AllowColSelect() As Boolean = True
        Public Property AllowHorizontalSplit() As Boolean
        Public Property AllowVerticalSplit() As Boolean
        Public Property ExtendRightColumn() As Boolean
        Public Property CellTips() As CellTipEnum
        Public Property GroupByCaption() As String = ""
        Public Property PropBag() As String = ""
        Public ReadOnly Property Images() As New List(Of Image)
        Public ReadOnly Property PrintInfo() As New PrintInfo()
        Public ReadOnly Property PreviewInfo() As New PreviewInfo()

#End Region

    End Class

End Namespace
