' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' C1Chart.ChartGroups(0): chart type, pixel-to-data mapping, and the series with their data.
Imports System.Collections.Generic
Imports System.Drawing

Namespace C1.Win.C1Chart

    ''' <summary>The chart's groups. Replay only uses group 0, the only one here.</summary>
    Public NotInheritable Class ChartGroupsCollection
        Private ReadOnly _groups As New List(Of ChartGroup)

        Friend Sub New(ByVal owner As C1Chart)
            _groups.Add(New ChartGroup(owner))
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return _groups(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _groups.Count
            End Get
        End Property

        Friend Sub Reset()
            For Each g In _groups
                g.Reset()
            Next
        End Sub
    End Class

    ''' <summary>A chart type and the series drawn with it.</summary>
    Public NotInheritable Class ChartGroup
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _chartData As ChartData
        Private _chartType As Chart2DTypeEnum = Chart2DTypeEnum.XYPlot

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
            _chartData = New ChartData(owner)
        End Sub

        Friend Sub Reset()
            _chartType = Chart2DTypeEnum.XYPlot
            _chartData.SeriesList.Clear()
        End Sub

        Public Property ChartType() As Chart2DTypeEnum
            Get
                Return _chartType
            End Get
            Set(ByVal value As Chart2DTypeEnum)
                _chartType = value
                _owner.Changed()
            End Set
        End Property

        Public ReadOnly Property ChartData() As ChartData
            Get
                Return _chartData
            End Get
        End Property

        ''' <summary>Maps a pixel of the control (client coordinates) to data coordinates (OLE
        ''' Automation dates on a date axis). False when the pixel is outside the plot area or
        ''' the chart has no axes (pie).</summary>
        Public Function CoordToDataCoord(ByVal x As Integer, ByVal y As Integer, ByRef dataX As Double, ByRef dataY As Double) As Boolean
            Return _owner.PixelToData(x, y, dataX, dataY)
        End Function

        ''' <summary>As the Double form, for callers holding Single variables.</summary>
        Public Function CoordToDataCoord(ByVal x As Integer, ByVal y As Integer, ByRef dataX As Single, ByRef dataY As Single) As Boolean
            Dim dx, dy As Double
            If Not _owner.PixelToData(x, y, dx, dy) Then Return False
            dataX = CSng(dx)
            dataY = CSng(dy)
            Return True
        End Function
    End Class

    ''' <summary>Holds a group's series.</summary>
    Public NotInheritable Class ChartData
        Private ReadOnly _seriesList As ChartDataSeriesCollection

        Friend Sub New(ByVal owner As C1Chart)
            _seriesList = New ChartDataSeriesCollection(owner)
        End Sub

        Public ReadOnly Property SeriesList() As ChartDataSeriesCollection
            Get
                Return _seriesList
            End Get
        End Property
    End Class

    Public NotInheritable Class ChartDataSeriesCollection
        Implements IEnumerable(Of ChartDataSeries)

        Private ReadOnly _owner As C1Chart
        Private ReadOnly _series As New List(Of ChartDataSeries)

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Adds an empty series, shown, without colours of its own.</summary>
        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries(_owner)
            s.Label = "Series " & (_series.Count + 1).ToString()
            _series.Add(s)
            _owner.Changed()
            Return s
        End Function

        Public Sub Clear()
            _series.Clear()
            _owner.Changed()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _series.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartDataSeries
            Get
                Return _series(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ChartDataSeries) Implements IEnumerable(Of ChartDataSeries).GetEnumerator
            Return _series.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _series.GetEnumerator()
        End Function
    End Class

    ''' <summary>One series: X and Y values, label, colours and display mode.</summary>
    Public NotInheritable Class ChartDataSeries
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _x As ChartDataArray
        Private ReadOnly _y As ChartDataArray
        Private ReadOnly _pointData As ChartPointData
        Private ReadOnly _lineStyle As ChartLineStyle
        Private ReadOnly _symbolStyle As ChartSymbolStyle
        Private _label As String = ""
        Private _display As SeriesDisplayEnum = SeriesDisplayEnum.Show

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
            _x = New ChartDataArray(owner)
            _y = New ChartDataArray(owner)
            _pointData = New ChartPointData(Me)
            _lineStyle = New ChartLineStyle(owner)
            _symbolStyle = New ChartSymbolStyle(owner)
        End Sub

        ''' <summary>X values. Dates are kept as OLE Automation dates.</summary>
        Public ReadOnly Property X() As ChartDataArray
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y() As ChartDataArray
            Get
                Return _y
            End Get
        End Property

        ''' <summary>The points as a whole; setting its Length sizes X and Y together.</summary>
        Public ReadOnly Property PointData() As ChartPointData
            Get
                Return _pointData
            End Get
        End Property

        ''' <summary>Legend text (the slice name on a pie).</summary>
        Public Property Label() As String
            Get
                Return _label
            End Get
            Set(ByVal value As String)
                _label = If(value, "")
                _owner.Changed()
            End Set
        End Property

        Public Property Display() As SeriesDisplayEnum
            Get
                Return _display
            End Get
            Set(ByVal value As SeriesDisplayEnum)
                _display = value
                _owner.Changed()
            End Set
        End Property

        ''' <summary>Colour of the line (XY plot), of the bar, or of the slice.</summary>
        Public ReadOnly Property LineStyle() As ChartLineStyle
            Get
                Return _lineStyle
            End Get
        End Property

        ''' <summary>Colour of the point markers (XY plot).</summary>
        Public ReadOnly Property SymbolStyle() As ChartSymbolStyle
            Get
                Return _symbolStyle
            End Get
        End Property
    End Class

    ''' <summary>The values of one coordinate of a series, stored as Double.</summary>
    Public NotInheritable Class ChartDataArray
        Private ReadOnly _owner As C1Chart
        Private _values As Double() = New Double() {}
        Private _isDate As Boolean

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Replaces the values with a copy of data (numbers or DateTime values; dates are
        ''' stored as OLE Automation dates). Nothing empties the array.</summary>
        Public Sub CopyDataIn(ByVal data As Array)
            If data Is Nothing Then
                _values = New Double() {}
                _isDate = False
            Else
                Dim v(data.Length - 1) As Double
                Dim anyDate As Boolean = False
                For i As Integer = 0 To data.Length - 1
                    v(i) = ToDouble(data.GetValue(i), anyDate)
                Next
                _values = v
                _isDate = anyDate OrElse data.GetType().GetElementType() Is GetType(DateTime)
            End If
            _owner.Changed()
        End Sub

        ''' <summary>Number of values. Setting it cuts the array or pads it with zeros.</summary>
        Public Property Length() As Integer
            Get
                Return _values.Length
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                ReDim Preserve _values(value - 1)
                _owner.Changed()
            End Set
        End Property

        ''' <summary>One value, as a Double (a Date for an array filled with dates).</summary>
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                If _isDate Then Return DateTime.FromOADate(_values(index))
                Return _values(index)
            End Get
            Set(ByVal value As Object)
                Dim d As Boolean = False
                _values(index) = ToDouble(value, d)
                _owner.Changed()
            End Set
        End Property

        Friend ReadOnly Property Values() As Double()
            Get
                Return _values
            End Get
        End Property

        Friend ReadOnly Property IsDate() As Boolean
            Get
                Return _isDate
            End Get
        End Property

        Private Shared Function ToDouble(ByVal o As Object, ByRef isDate As Boolean) As Double
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return Double.NaN
            If TypeOf o Is DateTime Then
                isDate = True
                Return DirectCast(o, DateTime).ToOADate()
            End If
            Return Convert.ToDouble(o, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>The points of a series as a whole.</summary>
    Public NotInheritable Class ChartPointData
        Private ReadOnly _series As ChartDataSeries

        Friend Sub New(ByVal series As ChartDataSeries)
            _series = series
        End Sub

        ''' <summary>Number of points; setting it sizes X and Y alike.</summary>
        Public Property Length() As Integer
            Get
                Return Math.Min(_series.X.Length, _series.Y.Length)
            End Get
            Set(ByVal value As Integer)
                _series.X.Length = value
                _series.Y.Length = value
            End Set
        End Property
    End Class

    Public NotInheritable Class ChartLineStyle
        Private ReadOnly _owner As C1Chart
        Private _color As Color = Color.Empty

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Color.Empty (the default) takes the colour from the chart's palette.</summary>
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
                _owner.Changed()
            End Set
        End Property
    End Class

    Public NotInheritable Class ChartSymbolStyle
        Private ReadOnly _owner As C1Chart
        Private _color As Color = Color.Empty

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Color.Empty (the default) takes the colour from the chart's palette.</summary>
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
                _owner.Changed()
            End Set
        End Property
    End Class

End Namespace
