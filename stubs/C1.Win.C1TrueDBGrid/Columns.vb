' Stand-in for ComponentOne C1TrueDBGrid, written from Replay's callers; built on DataGridView.
' Columns, display columns, the one split and the selected-row list of the grid.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>A grid column: what it shows (DataField) and how (Caption, NumberFormat).</summary>
    Public Class C1DataColumn
        Private _caption As String
        Private _numberFormat As String = ""
        Private ReadOnly _display As C1DisplayColumn
        Friend Owner As C1TrueDBGrid
        ' The view column showing this one, once the grid has made it.
        Friend GridColumn As DataGridViewColumn

        ''' <summary>A DataField that is not a field of the source makes an unbound column.</summary>
        Public Sub New(ByVal caption As String, ByVal dataField As String, ByVal dataType As Type)
            _caption = caption
            Me.DataField = dataField
            Me.DataType = dataType
            _display = New C1DisplayColumn(Me)
        End Sub

        Public Property DataField() As String
        Public Property DataType() As Type

        Public Property Caption() As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                _caption = value
                If GridColumn IsNot Nothing Then GridColumn.HeaderText = value
            End Set
        End Property

        ''' <summary>A .NET format string (as for ToString) for the column's values.</summary>
        Public Property NumberFormat() As String
            Get
                Return _numberFormat
            End Get
            Set(ByVal value As String)
                _numberFormat = If(value, "")
                If GridColumn IsNot Nothing Then GridColumn.DefaultCellStyle.Format = _numberFormat
            End Set
        End Property

        ''' <summary>The text the column shows for a row (list position).</summary>
        Public Function CellText(ByVal row As Integer) As String
            If Owner Is Nothing Then Throw New InvalidOperationException("The column is not in a grid.")
            Return Owner.CellText(row, Owner.Columns.IndexOf(Me))
        End Function

        Friend ReadOnly Property Display() As C1DisplayColumn
            Get
                Return _display
            End Get
        End Property
    End Class

    ''' <summary>How a column is shown in the split: visible, width, styled by FetchCellStyle.</summary>
    Public Class C1DisplayColumn
        Private ReadOnly _dataColumn As C1DataColumn
        Private _visible As Boolean = True
        Private _width As Integer = 100

        Friend Sub New(ByVal dataColumn As C1DataColumn)
            _dataColumn = dataColumn
        End Sub

        Public ReadOnly Property DataColumn() As C1DataColumn
            Get
                Return _dataColumn
            End Get
        End Property

        ''' <summary>When True, the grid raises FetchCellStyle for this column's cells.</summary>
        Public Property FetchStyle() As Boolean

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                If _dataColumn.GridColumn IsNot Nothing Then _dataColumn.GridColumn.Visible = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                ' The user may have dragged the column wider.
                If _dataColumn.GridColumn IsNot Nothing Then Return _dataColumn.GridColumn.Width
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
                If _dataColumn.GridColumn IsNot Nothing Then _dataColumn.GridColumn.Width = value
            End Set
        End Property

        ''' <summary>Fits the width to the caption and to the text of every row.</summary>
        Public Sub AutoSize()
            If _dataColumn.Owner Is Nothing Then Throw New InvalidOperationException("The column is not in a grid.")
            _dataColumn.Owner.AutoSizeColumn(_dataColumn)
        End Sub
    End Class

    ''' <summary>The grid's columns. Adding, inserting or removing one shows at once.</summary>
    Public Class C1DataColumnCollection
        Inherits Collection(Of C1DataColumn)

        Private ReadOnly _grid As C1TrueDBGrid
        Private _loading As Boolean

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            _grid = grid
        End Sub

        ' Replaces every column without showing each step.
        Friend Sub Load(ByVal cols As IEnumerable(Of C1DataColumn))
            _loading = True
            Try
                Clear()
                For Each c As C1DataColumn In cols
                    Add(c)
                Next
            Finally
                _loading = False
            End Try
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1DataColumn)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            MyBase.InsertItem(index, item)
            item.Owner = _grid
            Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As C1DataColumn)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            Items(index).Owner = Nothing
            Items(index).GridColumn = Nothing
            MyBase.SetItem(index, item)
            item.Owner = _grid
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Items(index).Owner = Nothing
            Items(index).GridColumn = Nothing
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c As C1DataColumn In Items
                c.Owner = Nothing
                c.GridColumn = Nothing
            Next
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Changed()
            If Not _loading Then _grid.BindView()
        End Sub
    End Class

    ''' <summary>The grid's one split: all its columns and rows.</summary>
    Public Class Split
        Private ReadOnly _grid As C1TrueDBGrid
        Private ReadOnly _rows As ViewRowCollection

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            _grid = grid
            _rows = New ViewRowCollection(grid)
        End Sub

        ''' <summary>One display column a column, in the order of Columns.</summary>
        Public ReadOnly Property DisplayColumns() As ReadOnlyCollection(Of C1DisplayColumn)
            Get
                Dim l As New List(Of C1DisplayColumn)
                For Each c As C1DataColumn In _grid.Columns
                    l.Add(c.Display)
                Next
                Return New ReadOnlyCollection(Of C1DisplayColumn)(l)
            End Get
        End Property

        Public ReadOnly Property Rows() As ViewRowCollection
            Get
                Return _rows
            End Get
        End Property
    End Class

    ''' <summary>The rows a split shows: one a row of the bound list.</summary>
    Public Class ViewRowCollection
        Private ReadOnly _grid As C1TrueDBGrid
        Private Shared ReadOnly DataRowInfo As New ViewRow(RowTypeEnum.DataRow)

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            _grid = grid
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _grid.RowCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ViewRow
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException("index", index, "No such row.")
                Return DataRowInfo
            End Get
        End Property
    End Class

    Public Class ViewRow
        Private ReadOnly _rowType As RowTypeEnum

        Friend Sub New(ByVal rowType As RowTypeEnum)
            _rowType = rowType
        End Sub

        Public ReadOnly Property RowType() As RowTypeEnum
            Get
                Return _rowType
            End Get
        End Property
    End Class

    ''' <summary>Selected rows (list positions), in the order added; a row is held once.
    ''' Changes made here show in the grid and raise no SelChange.</summary>
    Public Class SelectedRowCollection
        Implements IEnumerable(Of Integer)

        Private ReadOnly _grid As C1TrueDBGrid
        Private ReadOnly _rows As New List(Of Integer)
        Private ReadOnly _set As New HashSet(Of Integer)

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            _grid = grid
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Integer
            Get
                Return _rows(index)
            End Get
        End Property

        Public Sub Add(ByVal row As Integer)
            If Not _set.Add(row) Then Return
            _rows.Add(row)
            _grid.SelectViewRow(row)
        End Sub

        Public Sub Clear()
            Reset(New Integer() {})
            _grid.ApplySelection()
        End Sub

        ' Takes other rows without touching the view.
        Friend Sub Reset(ByVal rows As IEnumerable(Of Integer))
            _rows.Clear()
            _set.Clear()
            For Each r As Integer In rows
                If _set.Add(r) Then _rows.Add(r)
            Next
        End Sub

        Friend Function Contains(ByVal row As Integer) As Boolean
            Return _set.Contains(row)
        End Function

        Friend Function SameAs(ByVal sortedRows As List(Of Integer)) As Boolean
            If sortedRows.Count <> _set.Count Then Return False
            For Each r As Integer In sortedRows
                If Not _set.Contains(r) Then Return False
            Next
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Integer) Implements IEnumerable(Of Integer).GetEnumerator
            Return _rows.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
