' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' The enumerations the callers name or cast to. Only members the callers need are present.
Namespace C1.Win.C1Chart

    ''' <summary>Kind of chart a group draws. DatasetChartRepositoryObject parses Replay's ChartType
    ''' names (Bar, XYPlot, Pie) into this enum, so the names must stay as they are.</summary>
    Public Enum Chart2DTypeEnum
        XYPlot = 0
        Bar = 1
        Pie = 2
    End Enum

    ''' <summary>How the X axis is annotated.</summary>
    Public Enum AnnotationMethodEnum
        ''' <summary>Tick values, formatted by AnnoFormat.</summary>
        Values = 0
        ''' <summary>Only the texts added to ValueLabels, each at its value.</summary>
        ValueLabels = 1
    End Enum

    ''' <summary>Format of axis values when AnnoMethod is Values.</summary>
    Public Enum FormatEnum
        ''' <summary>Plain numbers.</summary>
        NumericManual = 0
        ''' <summary>Values are OLE Automation dates and are shown as dates.</summary>
        DateManual = 1
    End Enum

    ''' <summary>Palette used for series that have no colour of their own. Replay casts the value 3
    ''' to it and parses names from a menu, so there are at least four.</summary>
    Public Enum ColorGeneration
        Standard = 0
        Pastel = 1
        Grayscale = 2
        Vivid = 3
    End Enum

    ''' <summary>How a series is shown. Replay sets the value 3 on every series it fills, and marks
    ''' missing y values with Single.MinValue.</summary>
    Public Enum SeriesDisplayEnum
        ''' <summary>Drawn, every point as given.</summary>
        Show = 0
        ''' <summary>Not drawn, but listed in the legend.</summary>
        Hidden = 1
        ''' <summary>Neither drawn nor listed.</summary>
        Excluded = 2
        ''' <summary>Drawn, leaving out points whose y is Single.MinValue or NaN (holes).</summary>
        SkipHoles = 3
    End Enum

    ''' <summary>Shape of an alarm zone.</summary>
    Public Enum AlarmZoneShapeEnum
        Rectangle = 0
    End Enum

End Namespace
