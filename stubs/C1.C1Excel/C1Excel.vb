' Stand-in for ComponentOne C1Excel (C1.C1Excel), written from Replay's caller
' (src/RepositoryFolderReport.vb); the .xls file (BIFF8) is written with NPOI's HSSFWorkbook.
'
' The caller makes a book, clears its sheets, adds one sheet per repository object, puts values
' and styles (a font each) into cells by (row, column), and saves the book to a file. The book is
' kept here as a plain model; Save turns it into an NPOI workbook and writes it.

Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace C1.C1Excel

    ''' <summary>A workbook. A new book holds one empty sheet, "Sheet1".</summary>
    Public Class C1XLBook

        Private ReadOnly _sheets As XLSheetCollection

        Public Sub New()
            _sheets = New XLSheetCollection(Me)
            _sheets.Add("Sheet1")
        End Sub

        ''' <summary>The book's sheets, in order.</summary>
        Public ReadOnly Property Sheets As XLSheetCollection
            Get
                Return _sheets
            End Get
        End Property

        ''' <summary>
        ''' Writes the book to fileName as an Excel 97-2003 workbook (.xls), replacing any file
        ''' there. A book without sheets is written with one empty sheet, since a workbook must
        ''' have one.
        ''' </summary>
        Public Sub Save(ByVal fileName As String)
            If String.IsNullOrEmpty(fileName) Then Throw New ArgumentNullException(NameOf(fileName))
            Dim wb As New HSSFWorkbook()
            Dim styles As New StyleCache(wb)
            If _sheets.Items.Count = 0 Then
                wb.CreateSheet("Sheet1")
            End If
            For Each s As XLSheet In _sheets.Items
                WriteSheet(wb, styles, s)
            Next
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                wb.Write(fs)
            End Using
            wb.Close()
        End Sub

        Private Shared Sub WriteSheet(ByVal wb As HSSFWorkbook, ByVal styles As StyleCache, ByVal s As XLSheet)
            Dim sheet As ISheet = wb.CreateSheet(s.Name)
            For Each entry As KeyValuePair(Of Long, XLCell) In s.Cells
                Dim r As Integer = CInt(entry.Key \ XLSheet.MaxColumns)
                Dim c As Integer = CInt(entry.Key Mod XLSheet.MaxColumns)
                Dim row As IRow = sheet.GetRow(r)
                If row Is Nothing Then row = sheet.CreateRow(r)
                Dim cell As ICell = row.CreateCell(c)
                Dim isDate As Boolean = SetValue(cell, entry.Value.Value)
                Dim st As XLStyle = entry.Value.Style
                If st IsNot Nothing OrElse isDate Then
                    cell.CellStyle = styles.Get(st, isDate)
                End If
                ' Rows keep the default height unless a bigger font needs more room.
                If st IsNot Nothing AndAlso st.Font IsNot Nothing Then
                    Dim needed As Single = st.Font.SizeInPoints * 1.3F
                    If needed > row.HeightInPoints Then row.HeightInPoints = needed
                End If
            Next
        End Sub

        ''' <summary>Puts value into cell by its type; True when it became a date.</summary>
        Private Shared Function SetValue(ByVal cell As ICell, ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                Return False
            End If
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.String, TypeCode.Char
                    SetText(cell, Convert.ToString(value, CultureInfo.CurrentCulture))
                Case TypeCode.Boolean
                    cell.SetCellValue(CBool(value))
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                     TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double,
                     TypeCode.Decimal
                    Dim d As Double = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                    If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then
                        SetText(cell, Convert.ToString(value, CultureInfo.CurrentCulture))
                    Else
                        cell.SetCellValue(d)
                    End If
                Case TypeCode.DateTime
                    Dim dt As DateTime = CDate(value)
                    ' Excel's dates start in 1900; earlier ones are written as text.
                    If dt.Year < 1900 Then
                        SetText(cell, dt.ToString(CultureInfo.CurrentCulture))
                    Else
                        cell.SetCellValue(dt)
                        Return True
                    End If
                Case Else
                    SetText(cell, Convert.ToString(value, CultureInfo.CurrentCulture))
            End Select
            Return False
        End Function

        Private Shared Sub SetText(ByVal cell As ICell, ByVal text As String)
            ' 32767 characters is the most a cell holds.
            If text.Length > 32767 Then text = text.Substring(0, 32767)
            cell.SetCellValue(text)
        End Sub

        ''' <summary>One NPOI cell style per XLStyle (and per XLStyle holding a date).</summary>
        Private NotInheritable Class StyleCache
            Private ReadOnly _wb As HSSFWorkbook
            Private ReadOnly _plain As New Dictionary(Of XLStyle, ICellStyle)
            Private ReadOnly _dated As New Dictionary(Of XLStyle, ICellStyle)
            Private _dateOnly As ICellStyle

            Public Sub New(ByVal wb As HSSFWorkbook)
                _wb = wb
            End Sub

            Public Function [Get](ByVal st As XLStyle, ByVal isDate As Boolean) As ICellStyle
                If st Is Nothing Then
                    If _dateOnly Is Nothing Then _dateOnly = Make(Nothing, True)
                    Return _dateOnly
                End If
                Dim map As Dictionary(Of XLStyle, ICellStyle) = If(isDate, _dated, _plain)
                Dim result As ICellStyle = Nothing
                If Not map.TryGetValue(st, result) Then
                    result = Make(st, isDate)
                    map.Add(st, result)
                End If
                Return result
            End Function

            Private Function Make(ByVal st As XLStyle, ByVal isDate As Boolean) As ICellStyle
                Dim cs As ICellStyle = _wb.CreateCellStyle()
                If st IsNot Nothing AndAlso st.Font IsNot Nothing Then
                    Dim f As Font = st.Font
                    Dim xf As IFont = _wb.CreateFont()
                    xf.FontName = f.Name
                    xf.FontHeightInPoints = f.SizeInPoints
                    xf.IsBold = f.Bold
                    xf.IsItalic = f.Italic
                    xf.IsStrikeout = f.Strikeout
                    If f.Underline Then xf.Underline = FontUnderlineType.Single
                    cs.SetFont(xf)
                End If
                If isDate Then
                    cs.DataFormat = _wb.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")
                End If
                Return cs
            End Function
        End Class
    End Class

    ''' <summary>The sheets of a C1XLBook.</summary>
    Public Class XLSheetCollection

        Private ReadOnly _book As C1XLBook
        Private ReadOnly _items As New List(Of XLSheet)

        Friend Sub New(ByVal book As C1XLBook)
            _book = book
        End Sub

        Friend ReadOnly Property Items As List(Of XLSheet)
            Get
                Return _items
            End Get
        End Property

        ''' <summary>Removes every sheet.</summary>
        Public Sub Clear()
            _items.Clear()
        End Sub

        ''' <summary>
        ''' Adds an empty sheet at the end and returns it. The name is made one Excel accepts:
        ''' the characters : \ / ? * [ ] become ".", leading and trailing apostrophes and spaces
        ''' go, it is cut to 31 characters, an empty name becomes "SheetN", and a name already
        ''' used in the book (ignoring case) gets " (2)", " (3)", ... added.
        ''' </summary>
        Public Function Add(ByVal name As String) As XLSheet
            Dim sheet As New XLSheet(_book, UniqueName(CleanName(name)))
            _items.Add(sheet)
            Return sheet
        End Function

        Private Function CleanName(ByVal name As String) As String
            Dim s As String = If(name, "")
            For Each c As Char In New Char() {":"c, "\"c, "/"c, "?"c, "*"c, "["c, "]"c}
                s = s.Replace(c, "."c)
            Next
            s = s.Trim(" "c, "'"c)
            If s.Length > 31 Then s = s.Substring(0, 31).Trim(" "c, "'"c)
            If s.Length = 0 Then s = "Sheet" & (_items.Count + 1).ToString(CultureInfo.InvariantCulture)
            Return s
        End Function

        Private Function UniqueName(ByVal name As String) As String
            If Not IsUsed(name) Then Return name
            Dim n As Integer = 2
            Do
                Dim suffix As String = " (" & n.ToString(CultureInfo.InvariantCulture) & ")"
                Dim candidate As String = name.Substring(0, Math.Min(name.Length, 31 - suffix.Length)) & suffix
                If Not IsUsed(candidate) Then Return candidate
                n += 1
            Loop
        End Function

        Private Function IsUsed(ByVal name As String) As Boolean
            For Each s As XLSheet In _items
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>A sheet: cells addressed by zero-based row and column.</summary>
    Public Class XLSheet

        ''' <summary>Rows and columns an .xls sheet holds.</summary>
        Friend Const MaxRows As Integer = 65536
        Friend Const MaxColumns As Integer = 256

        Private ReadOnly _book As C1XLBook
        Private ReadOnly _name As String
        Private ReadOnly _cells As New SortedDictionary(Of Long, XLCell)

        Friend Sub New(ByVal book As C1XLBook, ByVal name As String)
            _book = book
            _name = name
        End Sub

        Friend ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Friend ReadOnly Property Cells As SortedDictionary(Of Long, XLCell)
            Get
                Return _cells
            End Get
        End Property

        ''' <summary>
        ''' The cell at (row, col), both zero-based, made empty on first use; the same cell
        ''' object is returned every time. An .xls sheet has rows 0-65535 and columns 0-255:
        ''' outside them this throws ArgumentOutOfRangeException.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As XLCell
            Get
                If row < 0 OrElse row >= MaxRows Then
                    Throw New ArgumentOutOfRangeException(NameOf(row), row, "An .xls sheet has rows 0 to 65535.")
                End If
                If col < 0 OrElse col >= MaxColumns Then
                    Throw New ArgumentOutOfRangeException(NameOf(col), col, "An .xls sheet has columns 0 to 255.")
                End If
                Dim key As Long = CLng(row) * MaxColumns + col
                Dim cell As XLCell = Nothing
                If Not _cells.TryGetValue(key, cell) Then
                    cell = New XLCell()
                    _cells.Add(key, cell)
                End If
                Return cell
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A cell: its value and its style. Values are written by type: numbers as numbers,
    ''' Boolean as Boolean, DateTime (from 1900 on) as a date, Nothing and DBNull as an empty
    ''' cell, anything else as its text.
    ''' </summary>
    Public Class XLCell

        Private _value As Object
        Private _style As XLStyle

        Friend Sub New()
        End Sub

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Property Style As XLStyle
            Get
                Return _style
            End Get
            Set(ByVal value As XLStyle)
                _style = value
            End Set
        End Property
    End Class

    ''' <summary>A cell style of a book. It holds a font; Nothing keeps the book's default font.</summary>
    Public Class XLStyle

        Private ReadOnly _book As C1XLBook
        Private _font As Font

        Public Sub New(ByVal book As C1XLBook)
            _book = book
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property
    End Class

End Namespace
