' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' Turns the chart's object model into a ZedGraph GraphPane.
Imports System.Drawing
Imports ZedGraph

Namespace C1.Win.C1Chart

    Partial Public Class C1Chart

        Private Shared ReadOnly Palettes As Color()() = {
            New Color() {Color.RoyalBlue, Color.Crimson, Color.ForestGreen, Color.DarkOrange, Color.MediumPurple, Color.Teal, Color.SaddleBrown, Color.DeepPink, Color.Olive, Color.Navy},
            New Color() {Color.LightSkyBlue, Color.LightPink, Color.PaleGreen, Color.NavajoWhite, Color.Thistle, Color.PaleTurquoise, Color.Wheat, Color.LightCoral, Color.Khaki, Color.LightSteelBlue},
            New Color() {Color.FromArgb(40, 40, 40), Color.FromArgb(90, 90, 90), Color.FromArgb(130, 130, 130), Color.FromArgb(170, 170, 170), Color.FromArgb(60, 60, 60), Color.FromArgb(110, 110, 110), Color.FromArgb(150, 150, 150), Color.FromArgb(190, 190, 190)},
            New Color() {Color.Blue, Color.Red, Color.Lime, Color.Orange, Color.Magenta, Color.Cyan, Color.Gold, Color.DarkViolet, Color.Chartreuse, Color.OrangeRed}}

        Private Function PaletteColor(ByVal index As Integer) As Color
            Dim p As Integer = CInt(_colorGeneration)
            ' ColorGeneration values past the four palettes above fall back to the first one,
            ' while C1Chart gives each ColorGeneration value its own colours.
            If p < 0 OrElse p >= Palettes.Length Then p = 0
            Return Palettes(p)(index Mod Palettes(p).Length)
        End Function

        Private Shared Function IsHole(ByVal y As Double) As Boolean
            Return Double.IsNaN(y) OrElse y <= Single.MinValue
        End Function

        ''' <summary>Builds the pane for the model, laid out in bounds.</summary>
        Private Function BuildPane(ByVal g As Graphics, ByVal bounds As Rectangle) As GraphPane
            Dim rect As New RectangleF(bounds.X, bounds.Y, Math.Max(bounds.Width, 10), Math.Max(bounds.Height, 10))
            Dim pane As New GraphPane(rect, _header.Text, "", "")
            pane.IsFontsScaled = False
            pane.Border.IsVisible = False
            pane.Fill = New Fill(BackColor)
            pane.Chart.Fill = New Fill(Color.White, Color.FromArgb(232, 236, 244), 90.0F)
            pane.Title.IsVisible = _header.Text.Length > 0
            pane.Title.FontSpec.Size = 14
            pane.Title.FontSpec.FontColor = ForeColor
            pane.XAxis.Title.IsVisible = False
            pane.YAxis.Title.IsVisible = False
            pane.YAxis.MajorGrid.IsVisible = True
            pane.YAxis.MajorGrid.Color = Color.Silver
            pane.Legend.IsVisible = _legend.Visible
            ' The legend always sits on the right here, while C1Chart places it by Legend.Compass.
            pane.Legend.Position = LegendPos.Right
            pane.Legend.FontSpec.Size = 9

            ' Only the first chart group is drawn, while C1Chart can also draw a second group with
            ' its own series.
            Dim group As ChartGroup = _chartGroups(0)
            Dim index As Integer = -1
            For Each s As ChartDataSeries In group.ChartData.SeriesList
                index += 1
                If s.Display = SeriesDisplayEnum.Excluded Then Continue For
                Dim baseColor As Color = If(s.LineStyle.Color.IsEmpty, PaletteColor(index), s.LineStyle.Color)
                Dim symbolColor As Color = If(s.SymbolStyle.Color.IsEmpty, baseColor, s.SymbolStyle.Color)
                Dim curve As CurveItem
                Select Case group.ChartType
                    Case Chart2DTypeEnum.Pie
                        Dim v As Double = 0
                        If s.Y.Length > 0 AndAlso Not IsHole(s.Y.Values(0)) Then v = Math.Abs(s.Y.Values(0))
                        Dim slice As PieItem = pane.AddPieSlice(v, baseColor, 0, s.Label)
                        slice.Fill = New Fill(baseColor)
                        slice.LabelType = PieLabelType.Name_Percent
                        curve = slice
                    Case Chart2DTypeEnum.Bar
                        Dim bar As BarItem = pane.AddBar(s.Label, Points(s), baseColor)
                        bar.Bar.Fill = New Fill(baseColor)
                        bar.Bar.Border.Color = Color.FromArgb(baseColor.A, CInt(baseColor.R * 0.6), CInt(baseColor.G * 0.6), CInt(baseColor.B * 0.6))
                        curve = bar
                    ' Every chart type other than Pie and Bar, such as Area or HiLo, is drawn here
                    ' as a line plot, while C1Chart renders each of these types in its own way.
                    Case Else
                        ' Lines here are always 1.5 wide with size-6 circle symbols, and only the
                        ' colours of LineStyle and SymbolStyle are read, while C1Chart also
                        ' applies their thickness, pattern, shape and size.
                        Dim line As LineItem = pane.AddCurve(s.Label, Points(s), baseColor, SymbolType.Circle)
                        line.Line.Width = 1.5F
                        line.Symbol.Size = 6
                        line.Symbol.Fill = New Fill(symbolColor)
                        line.Symbol.Border.Color = symbolColor
                        curve = line
                End Select
                curve.Tag = s
                If s.Display = SeriesDisplayEnum.Hidden Then curve.IsVisible = False
            Next

            If group.ChartType = Chart2DTypeEnum.Pie Then
                pane.Chart.Fill = New Fill(BackColor)
                pane.Chart.Border.IsVisible = False
            Else
                SetUpAxis(pane, pane.XAxis, _chartArea.AxisX, bounds.Width)
                SetUpAxis(pane, pane.YAxis, _chartArea.AxisY, bounds.Height)
                If _zoomed Then
                    pane.XAxis.Scale.Min = _zx0 : pane.XAxis.Scale.Max = _zx1
                    pane.YAxis.Scale.Min = _zy0 : pane.YAxis.Scale.Max = _zy1
                End If
            End If

            pane.AxisChange(g)
            ' A fixed minimum above all the data would leave an empty or inverted axis.
            If Not _zoomed AndAlso pane.YAxis.Scale.Max <= pane.YAxis.Scale.Min Then
                pane.YAxis.Scale.Max = pane.YAxis.Scale.Min + 1
                pane.AxisChange(g)
            End If

            If group.ChartType <> Chart2DTypeEnum.Pie Then AddAlarmZones(pane)
            Return pane
        End Function

        ''' <summary>The series' points; holes become ZedGraph's Missing when Display asks for it.</summary>
        Private Shared Function Points(ByVal s As ChartDataSeries) As PointPairList
            Dim list As New PointPairList()
            Dim xs As Double() = s.X.Values
            Dim ys As Double() = s.Y.Values
            Dim skipHoles As Boolean = s.Display = SeriesDisplayEnum.SkipHoles
            For i As Integer = 0 To ys.Length - 1
                Dim x As Double = If(i < xs.Length, xs(i), i)
                Dim y As Double = ys(i)
                If Double.IsNaN(y) OrElse (skipHoles AndAlso IsHole(y)) Then y = PointPairBase.Missing
                list.Add(x, y)
            Next
            Return list
        End Function

        ''' <summary>Applies an axis' annotation settings and fixed minimum to a ZedGraph axis.</summary>
        Private Shared Sub SetUpAxis(ByVal pane As GraphPane, ByVal zAxis As Axis, ByVal a As ChartAxis, ByVal lengthPixels As Integer)
            zAxis.Scale.FontSpec.Size = 9
            ' Added to ZedGraph's own angle, which is 90 on the Y axis for level text.
            zAxis.Scale.FontSpec.Angle += a.AnnotationRotation
            ' Slanted labels end at their tick rather than straddle it.
            If a.AnnotationRotation > 0 Then zAxis.Scale.AlignH = AlignH.Right
            If a.AnnotationRotation < 0 Then zAxis.Scale.AlignH = AlignH.Left
            If Not a.AutoMinor Then zAxis.MinorTic.IsAllTics = False

            If a.AnnoMethod = AnnotationMethodEnum.ValueLabels AndAlso a.ValueLabels.Count > 0 Then
                zAxis.Type = AxisType.Linear
                Dim lo As Double = Double.MaxValue, hi As Double = Double.MinValue
                Dim allWhole As Boolean = True
                For Each kv In a.ValueLabels.Items
                    lo = Math.Min(lo, kv.Key)
                    hi = Math.Max(hi, kv.Key)
                    If kv.Key <> Math.Floor(kv.Key) Then allWhole = False
                Next
                zAxis.Scale.Min = lo - 0.5
                zAxis.Scale.Max = hi + 0.5
                If allWhole Then
                    ' One tick per label, thinned out so that the labels do not overlap.
                    Dim room As Integer = Math.Max(1, lengthPixels \ 16)
                    zAxis.Scale.MajorStep = Math.Max(1, Math.Ceiling((hi - lo + 1) / room))
                    zAxis.Scale.MinorStep = 1
                End If
                Dim labels As ValueLabelsCollection = a.ValueLabels
                AddHandler zAxis.ScaleFormatEvent, Function(p As GraphPane, ax As Axis, v As Double, i As Integer) If(labels.Find(v), "")
            ElseIf a.AnnoFormat = FormatEnum.DateManual Then
                zAxis.Type = AxisType.Date
            Else
                zAxis.Type = AxisType.Linear
            End If

            ' Only a fixed minimum is applied, so the maximum always comes from autoscaling or the
            ' zoom, while C1Chart also lets an axis keep a fixed Max.
            If a.IsMinFixed Then zAxis.Scale.Min = a.Min
        End Sub

        ''' <summary>
        ''' Each visible zone is drawn as a translucent rectangle with a dashed grey border, while
        ''' C1Chart alarm zones can also take other shapes and styles.
        ''' </summary>
        Private Sub AddAlarmZones(ByVal pane As GraphPane)
            For Each z As AlarmZone In _chartArea.PlotArea.AlarmZones.Items
                If Not z.Visible Then Continue For
                Dim x0 As Double = Math.Min(z.NearExtent, z.FarExtent)
                Dim x1 As Double = Math.Max(z.NearExtent, z.FarExtent)
                Dim y0 As Double = Math.Min(z.LowerExtent, z.UpperExtent)
                Dim y1 As Double = Math.Max(z.LowerExtent, z.UpperExtent)
                ' Location is the top left corner (x0, y1) in axis units.
                Dim box As New BoxObj(x0, y1, x1 - x0, y1 - y0, Color.DimGray, Color.FromArgb(170, z.BackColor))
                box.Location.CoordinateFrame = CoordType.AxisXYScale
                box.Border.Style = Drawing2D.DashStyle.Dash
                box.ZOrder = ZOrder.E_BehindCurves
                box.IsClippedToChartRect = True
                pane.GraphObjList.Add(box)
            Next
        End Sub

        ''' <summary>Tooltip text for point index of a curve.</summary>
        Private Function TipText(ByVal pane As GraphPane, ByVal curve As CurveItem, ByVal index As Integer) As String
            Dim s As ChartDataSeries = TryCast(curve.Tag, ChartDataSeries)
            If s Is Nothing OrElse index < 0 OrElse index >= curve.Points.Count Then Return ""
            Dim pt As PointPair = curve.Points(index)
            If TypeOf curve Is PieItem Then Return s.Label & ": " & DirectCast(curve, PieItem).Value.ToString("G6")
            If pt.IsMissing Then Return ""
            Dim xText As String
            Dim a As ChartAxis = _chartArea.AxisX
            If a.AnnoMethod = AnnotationMethodEnum.ValueLabels AndAlso a.ValueLabels.Find(pt.X) IsNot Nothing Then
                xText = a.ValueLabels.Find(pt.X)
            ElseIf pane.XAxis.Type = AxisType.Date Then
                xText = DateTime.FromOADate(pt.X).ToString("g")
            Else
                xText = pt.X.ToString("G6")
            End If
            Return s.Label & ": " & xText & ", " & pt.Y.ToString("G6")
        End Function

    End Class

End Namespace
