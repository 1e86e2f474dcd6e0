' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' C1Chart.Header, .Legend, .Interaction and .ToolTip.
Namespace C1.Win.C1Chart

    ''' <summary>The chart's title.</summary>
    Public NotInheritable Class ChartTitle
        Private ReadOnly _owner As C1Chart
        Private _text As String = ""

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Empty text shows no title.</summary>
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                _owner.Changed()
            End Set
        End Property
    End Class

    ''' <summary>The legend, on the right of the plot.</summary>
    Public NotInheritable Class ChartLegend
        Private ReadOnly _owner As C1Chart
        Private _visible As Boolean

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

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

    ''' <summary>Mouse zoom and pan. With Enabled, a left drag holding Shift zooms to the dragged
    ''' rectangle and a left drag holding Ctrl pans. (A drag without modifier keys is left to
    ''' the program, which draws its selection zone with it.)</summary>
    Public NotInheritable Class ChartInteraction
        Private ReadOnly _owner As C1Chart
        Private _enabled As Boolean

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
            End Set
        End Property

        ''' <summary>True while the chart is neither zoomed nor panned. Setting True undoes zoom
        ''' and pan.</summary>
        Public Property IsDefault() As Boolean
            Get
                Return Not _owner.IsZoomed
            End Get
            Set(ByVal value As Boolean)
                If value Then _owner.ClearZoom()
            End Set
        End Property
    End Class

    ''' <summary>With Enabled, hovering over a point shows its series and values.</summary>
    Public NotInheritable Class ChartToolTip
        Private ReadOnly _owner As C1Chart
        Private _enabled As Boolean

        Friend Sub New(ByVal owner As C1Chart)
            _owner = owner
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                If Not value Then _owner.HideTip()
            End Set
        End Property
    End Class

End Namespace
