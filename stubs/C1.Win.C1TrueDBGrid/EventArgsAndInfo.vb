' Stand-in for ComponentOne C1TrueDBGrid, written from Replay's callers; built on DataGridView.
' The grid's event arguments, enums, cell style and the print/preview settings the designers set.
Imports System.Drawing

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>SelChange: the selection has just changed; Cancel puts the former one back.</summary>
    Public Class CancelEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class

    ''' <summary>RowColChange: the current row or column has changed.</summary>
    Public Class RowColChangeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>Error: a data error of the grid. Set Handled to stop the grid's own report.</summary>
    Public Class ErrorEventArgs
        Inherits EventArgs

        Private ReadOnly _exception As Exception

        Public Sub New(ByVal exception As Exception)
            _exception = exception
        End Sub

        Public ReadOnly Property Exception() As Exception
            Get
                Return _exception
            End Get
        End Property

        Public Property Handled() As Boolean
    End Class

    ''' <summary>UnboundColumnFetch: set Value to what the unbound cell (Row, Col) shows.</summary>
    Public Class UnboundColumnFetchEventArgs
        Inherits EventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            _row = row
            _col = col
        End Sub

        ''' <summary>The row's position in the bound list.</summary>
        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property

        ''' <summary>The column's index in Columns.</summary>
        Public ReadOnly Property Col() As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Value() As Object
    End Class

    ''' <summary>FetchCellStyle: change CellStyle to colour the cell (Row, Column).</summary>
    Public Class FetchCellStyleEventArgs
        Inherits EventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _column As C1DisplayColumn
        Private ReadOnly _cellStyle As Style

        Public Sub New(ByVal row As Integer, ByVal column As C1DisplayColumn, ByVal cellStyle As Style)
            _row = row
            _column = column
            _cellStyle = cellStyle
        End Sub

        ''' <summary>The row's position in the bound list.</summary>
        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column() As C1DisplayColumn
            Get
                Return _column
            End Get
        End Property

        Public ReadOnly Property CellStyle() As Style
            Get
                Return _cellStyle
            End Get
        End Property
    End Class

    ''' <summary>The colours a cell is painted with.</summary>
    Public Class Style
        Public Sub New(ByVal backColor As Color, ByVal foreColor As Color)
            Me.BackColor = backColor
            Me.ForeColor = foreColor
        End Sub

        Public Property BackColor() As Color
        Public Property ForeColor() As Color
    End Class

    Public Enum DataViewEnum
        Normal
        Hierarchical
        Form
    End Enum

    Public Enum CellTipEnum
        None
        Floating
    End Enum

    Public Enum RowTypeEnum
        DataRow
    End Enum

    ''' <summary>Print settings the designers set; kept, not used.</summary>
    Public Class PrintInfo
        Public Property PageSettings() As System.Drawing.Printing.PageSettings
    End Class

    ''' <summary>Print preview settings the designers set; kept, not used.</summary>
    Public Class PreviewInfo
        Public Property Location() As Point
        Public Property Size() As Size
        Public Property ZoomFactor() As Double = 100
    End Class

End Namespace
