' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' Styles is only known from BarChartData and PieChartData: Styles.X.Color and Styles.X.ToString.
Imports System.Drawing

Namespace C1.Win.C1Chart

    ''' <summary>A named colour style.</summary>
    Public NotInheritable Class ChartStyle
        Private ReadOnly _name As String
        Private ReadOnly _color As Color

        Friend Sub New(ByVal name As String, ByVal color As Color)
            _name = name
            _color = color
        End Sub

        Public ReadOnly Property Color() As Color
            Get
                Return _color
            End Get
        End Property

        ''' <summary>The style's name, e.g. "Blue".</summary>
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    ''' <summary>The predefined styles.</summary>
    Public NotInheritable Class Styles
        Private Shared ReadOnly _default As New ChartStyle("Default", Color.SteelBlue)
        Private Shared ReadOnly _blue As New ChartStyle("Blue", Color.Blue)
        Private Shared ReadOnly _red As New ChartStyle("Red", Color.Red)
        Private Shared ReadOnly _green As New ChartStyle("Green", Color.Green)
        Private Shared ReadOnly _yellow As New ChartStyle("Yellow", Color.Yellow)
        Private Shared ReadOnly _noBorder As New ChartStyle("NoBorder", Color.Transparent)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property [Default]() As ChartStyle
            Get
                Return _default
            End Get
        End Property
        Public Shared ReadOnly Property Blue() As ChartStyle
            Get
                Return _blue
            End Get
        End Property
        Public Shared ReadOnly Property Red() As ChartStyle
            Get
                Return _red
            End Get
        End Property
        Public Shared ReadOnly Property Green() As ChartStyle
            Get
                Return _green
            End Get
        End Property
        Public Shared ReadOnly Property Yellow() As ChartStyle
            Get
                Return _yellow
            End Get
        End Property
        Public Shared ReadOnly Property NoBorder() As ChartStyle
            Get
                Return _noBorder
            End Get
        End Property
    End Class

End Namespace
