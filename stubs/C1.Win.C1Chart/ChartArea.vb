' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' C1Chart.ChartArea: AxisX / AxisY (annotation, value labels, minimum) and PlotArea.AlarmZones.
Imports System.Collections.Generic
Imports System.Drawing

Namespace C1.Win.C1Chart

    ''' <summary>The axes and plot area of a chart.</summary>
    Public NotInheritable Class ChartArea
        Private ReadOnly _axisX As ChartAxis
        ''' <summary>
        ''' Only the X and Y axes exist in this stub, unlike the ComponentOne ChartArea, which also
        ''' has AxisY2 for a second Y axis.
        ''' </summary>
        Private ReadOnly _axisY As ChartAxis
        Private ReadOnly _plotArea As PlotArea

        Friend Sub New(ByVal owner As C1Chart)
            _axisX = New ChartAxis(owner)
            _axisY = New ChartAxis(owner)
            _plotArea = New PlotArea(owner)
        End Sub

        Public ReadOnly Property AxisX() As ChartAxis
            Get
                Return _axisX
            End Get
        End Property

        Public ReadOnly Property AxisY() As ChartAxis
            Get
                Return _axisY
            End Get
        End Property

        Public ReadOnly Property PlotArea() As PlotArea
            Get
                Return _plotArea
            End Get
        End Property

        Friend Sub Reset()
            _axisX.Reset()
            _axisY.Reset()
            _plotArea.AlarmZones.Clear()
        End Sub
    End Class

    ''' <summary>One axis: how its values are annotated and, optionally, a fixed minimum.</summary>
    Public NotInheritable Class ChartAxis
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _valueLabels As ValueLabelsCollection
        Private _annoMethod As AnnotationMethodEnum
        Private _annoFormat As FormatEnum
        Private _rotation As Integer
        Private _autoMinor As Boolean
        Private _min As Double
        ''' <summary>
        ''' Only the Min setter and Reset change this flag, and callers can read it only through the
        ''' Friend IsMinFixed; the ComponentOne axis instead exposes AutoMin (with Max and AutoMax)
        ''' as public properties, so in this stub a fixed minimum goes back to automatic only
        ''' through Reset.
        ''' </summary>
        Private _autoMin As Boolean

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
            _valueLabels = New ValueLabelsCollection(owner)
            Reset()
        End Sub

        Friend Sub Reset()
            _valueLabels.Clear()
            _annoMethod = AnnotationMethodEnum.Values
            _annoFormat = FormatEnum.NumericManual
            _rotation = 0
            _autoMinor = True
            _min = 0
            _autoMin = True
            _owner.Changed()
        End Sub

        Public Property AnnoMethod() As AnnotationMethodEnum
            Get
                Return _annoMethod
            End Get
            Set(ByVal value As AnnotationMethodEnum)
                _annoMethod = value
                _owner.Changed()
            End Set
        End Property

        Public Property AnnoFormat() As FormatEnum
            Get
                Return _annoFormat
            End Get
            Set(ByVal value As FormatEnum)
                _annoFormat = value
                _owner.Changed()
            End Set
        End Property

        ''' <summary>Angle of the annotation text in degrees, counter-clockwise.</summary>
        Public Property AnnotationRotation() As Integer
            Get
                Return _rotation
            End Get
            Set(ByVal value As Integer)
                _rotation = value
                _owner.Changed()
            End Set
        End Property

        ''' <summary>False hides the minor ticks.</summary>
        Public Property AutoMinor() As Boolean
            Get
                Return _autoMinor
            End Get
            Set(ByVal value As Boolean)
                _autoMinor = value
                _owner.Changed()
            End Set
        End Property

        ''' <summary>Lowest value on the axis. Setting it fixes the minimum (until Reset).</summary>
        Public Property Min() As Double
            Get
                Return _min
            End Get
            Set(ByVal value As Double)
                _min = value
                _autoMin = False
                _owner.Changed()
            End Set
        End Property

        Public ReadOnly Property ValueLabels() As ValueLabelsCollection
            Get
                Return _valueLabels
            End Get
        End Property

        Friend ReadOnly Property IsMinFixed() As Boolean
            Get
                Return Not _autoMin
            End Get
        End Property
    End Class

    ''' <summary>Texts shown at given axis values when AnnoMethod is ValueLabels.</summary>
    Public NotInheritable Class ValueLabelsCollection
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _labels As New List(Of KeyValuePair(Of Double, String))

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        Public Sub Add(ByVal value As Double, ByVal text As String)
            _labels.Add(New KeyValuePair(Of Double, String)(value, text))
            _owner.Changed()
        End Sub

        Public Sub Clear()
            _labels.Clear()
            _owner.Changed()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _labels.Count
            End Get
        End Property

        ''' <summary>The text at value, or Nothing.</summary>
        Friend Function Find(ByVal value As Double) As String
            For Each kv In _labels
                If Math.Abs(kv.Key - value) < 0.000001 Then Return kv.Value
            Next
            Return Nothing
        End Function

        Friend ReadOnly Property Items() As List(Of KeyValuePair(Of Double, String))
            Get
                Return _labels
            End Get
        End Property
    End Class

    ''' <summary>The area inside the axes.</summary>
    Public NotInheritable Class PlotArea
        Private ReadOnly _alarmZones As AlarmZonesCollection

        Friend Sub New(ByVal owner As C1Chart)
            _alarmZones = New AlarmZonesCollection(owner)
        End Sub

        Public ReadOnly Property AlarmZones() As AlarmZonesCollection
            Get
                Return _alarmZones
            End Get
        End Property
    End Class

    ''' <summary>Shaded regions of the plot area, in data coordinates.</summary>
    Public NotInheritable Class AlarmZonesCollection
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _zones As New List(Of AlarmZone)

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        Public Function AddNewZone() As AlarmZone
            Dim z As New AlarmZone(_owner)
            _zones.Add(z)
            _owner.Changed()
            Return z
        End Function

        Public Sub Clear()
            _zones.Clear()
            _owner.Changed()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _zones.Count
            End Get
        End Property

        ''' <summary>Throws ArgumentOutOfRangeException when there is no zone at index.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As AlarmZone
            Get
                Return _zones(index)
            End Get
        End Property

        Friend ReadOnly Property Items() As List(Of AlarmZone)
            Get
                Return _zones
            End Get
        End Property
    End Class

    ''' <summary>A shaded rectangle from NearExtent to FarExtent on X and LowerExtent to
    ''' UpperExtent on Y, in data coordinates (OLE Automation dates on a date axis).</summary>
    Public NotInheritable Class AlarmZone
        Private ReadOnly _owner As C1Chart
        Private _backColor As Color = Color.LightYellow
        Private _near, _far, _lower, _upper As Double
        Private _shape As AlarmZoneShapeEnum = AlarmZoneShapeEnum.Rectangle
        Private _visible As Boolean = True

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        Public Property BackColor() As Color
            Get
                Return _backColor
            End Get
            Set(ByVal value As Color)
                _backColor = value
                _owner.Changed()
            End Set
        End Property

        Public Property NearExtent() As Double
            Get
                Return _near
            End Get
            Set(ByVal value As Double)
                _near = value
                _owner.Changed()
            End Set
        End Property

        Public Property FarExtent() As Double
            Get
                Return _far
            End Get
            Set(ByVal value As Double)
                _far = value
                _owner.Changed()
            End Set
        End Property

        Public Property LowerExtent() As Double
            Get
                Return _lower
            End Get
            Set(ByVal value As Double)
                _lower = value
                _owner.Changed()
            End Set
        End Property

        Public Property UpperExtent() As Double
            Get
                Return _upper
            End Get
            Set(ByVal value As Double)
                _upper = value
                _owner.Changed()
            End Set
        End Property

        Public Property Shape() As AlarmZoneShapeEnum
            Get
                Return _shape
            End Get
            Set(ByVal value As AlarmZoneShapeEnum)
                _shape = value
                _owner.Changed()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                _owner.Changed()
            End Set
        End Property
    End Class

End Namespace
