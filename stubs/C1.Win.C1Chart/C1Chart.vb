' Stand-in for ComponentOne C1Chart, written from Replay's callers; draws with ZedGraph.
' The chart control: the object model Replay fills, mouse zoom/pan and tooltips, SaveImage.
' Drawing is in C1Chart.Rendering.vb.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ZedGraph

Namespace C1.Win.C1Chart

    ''' <summary>A chart control drawing bar, XY-plot and pie charts of the series in
    ''' ChartGroups(0), with header, legend, axis annotation and alarm zones.</summary>
    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _chartArea As ChartArea
        Private ReadOnly _chartGroups As ChartGroupsCollection
        Private ReadOnly _header As ChartTitle
        Private ReadOnly _legend As ChartLegend
        Private ReadOnly _interaction As ChartInteraction
        Private ReadOnly _toolTip As ChartToolTip
        Private _colorGeneration As ColorGeneration = ColorGeneration.Standard
        Private _useAntiAliasedGraphics As Boolean
        Private _useAntiAliasedText As Boolean
        Private _autoScroll As Boolean
        Private _propBag As String = ""
        Private _initCount As Integer

        ' The pane drawn last, for mapping pixels to data; Nothing when the model changed since.
        Private _pane As GraphPane

        ' Zoom/pan: fixed axis ranges while _zoomed.
        Private _zoomed As Boolean
        Private _zx0, _zx1, _zy0, _zy1 As Double
        Private Enum DragMode
            None
            Zoom
            Pan
        End Enum
        Private _drag As DragMode = DragMode.None
        Private _dragStart As Point
        Private _dragNow As Point
        Private _panPane As GraphPane

        Private _tip As System.Windows.Forms.ToolTip
        Private _tipText As String = ""

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            _chartArea = New ChartArea(Me)
            _chartGroups = New ChartGroupsCollection(Me)
            _header = New ChartTitle(Me)
            _legend = New ChartLegend(Me)
            _interaction = New ChartInteraction(Me)
            _toolTip = New ChartToolTip(Me)
        End Sub

#Region "Object model"

        Public ReadOnly Property ChartArea() As ChartArea
            Get
                Return _chartArea
            End Get
        End Property

        Public ReadOnly Property ChartGroups() As ChartGroupsCollection
            Get
                Return _chartGroups
            End Get
        End Property

        Public ReadOnly Property Header() As ChartTitle
            Get
                Return _header
            End Get
        End Property

        Public ReadOnly Property Legend() As ChartLegend
            Get
                Return _legend
            End Get
        End Property

        Public ReadOnly Property Interaction() As ChartInteraction
            Get
                Return _interaction
            End Get
        End Property

        Public ReadOnly Property ToolTip() As ChartToolTip
            Get
                Return _toolTip
            End Get
        End Property

        ''' <summary>Palette for series without colours of their own.</summary>
        Public Property ColorGeneration() As ColorGeneration
            Get
                Return _colorGeneration
            End Get
            Set(ByVal value As ColorGeneration)
                _colorGeneration = value
                Changed()
            End Set
        End Property

        Public Property UseAntiAliasedGraphics() As Boolean
            Get
                Return _useAntiAliasedGraphics
            End Get
            Set(ByVal value As Boolean)
                _useAntiAliasedGraphics = value
                Changed()
            End Set
        End Property

        Public Property UseAntiAliasedText() As Boolean
            Get
                Return _useAntiAliasedText
            End Get
            Set(ByVal value As Boolean)
                _useAntiAliasedText = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept for the designer; the chart always fits the control and never scrolls.</summary>
        Public Property AutoScroll() As Boolean
            Get
                Return _autoScroll
            End Get
            Set(ByVal value As Boolean)
                _autoScroll = value
            End Set
        End Property

        ''' <summary>Designer-saved settings. Kept as given but not read: Replay calls Reset right
        ''' after loading and builds the chart in code.</summary>
        Public Property PropBag() As String
            Get
                Return _propBag
            End Get
            Set(ByVal value As String)
                _propBag = If(value, "")
            End Set
        End Property

        ''' <summary>Back to an empty XY plot: no series, title, legend, alarm zones, value labels,
        ''' fixed minimum or zoom; default palette, colours and anti-aliasing. Interaction and
        ''' ToolTip settings are kept.</summary>
        Public Sub Reset()
            _initCount += 1
            Try
                _chartGroups.Reset()
                _chartArea.Reset()
                _header.Text = ""
                _legend.Visible = False
                _colorGeneration = ColorGeneration.Standard
                _useAntiAliasedGraphics = False
                _useAntiAliasedText = False
                _zoomed = False
                _drag = DragMode.None
                ResetBackColor()
                ResetForeColor()
                HideTip()
            Finally
                _initCount -= 1
            End Try
            Changed()
        End Sub

        ''' <summary>Saves the chart, drawn at the control's size (640 x 480 when it has none), to
        ''' fileName. Formats GDI+ cannot encode (Exif, Wmf, Emf) are saved as PNG.</summary>
        Public Sub SaveImage(ByVal fileName As String, ByVal format As ImageFormat)
            Dim sz As Size = ClientSize
            If sz.Width <= 0 OrElse sz.Height <= 0 Then sz = New Size(640, 480)
            Using bmp As New Bitmap(sz.Width, sz.Height, PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(bmp)
                    DrawChart(g, New Rectangle(Point.Empty, sz))
                End Using
                bmp.Save(fileName, If(HasEncoder(format), format, ImageFormat.Png))
            End Using
        End Sub

        Private Shared Function HasEncoder(ByVal format As ImageFormat) As Boolean
            If format Is Nothing Then Return False
            For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
                If codec.FormatID = format.Guid Then Return True
            Next
            Return False
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initCount > 0 Then _initCount -= 1
            Changed()
        End Sub

        ''' <summary>Called by every part of the model when it changes.</summary>
        Friend Sub Changed()
            _pane = Nothing
            If _initCount = 0 AndAlso IsHandleCreated Then Invalidate()
        End Sub

#End Region

#Region "Pixel to data"

        ''' <summary>Maps a client pixel to data coordinates on the chart as last drawn.</summary>
        Friend Function PixelToData(ByVal x As Integer, ByVal y As Integer, ByRef dataX As Double, ByRef dataY As Double) As Boolean
            Dim pane As GraphPane = CurrentPane()
            If pane Is Nothing OrElse pane.CurveList.IsPieOnly OrElse IsPie() Then Return False
            Dim pt As New PointF(x, y)
            If Not pane.Chart.Rect.Contains(pt) Then Return False
            pane.ReverseTransform(pt, dataX, dataY)
            Return True
        End Function

        ''' <summary>The pane for the control's current size, built if the model changed.</summary>
        Private Function CurrentPane() As GraphPane
            If _pane Is Nothing OrElse _pane.Rect.Width <> Math.Max(ClientSize.Width, 10) OrElse _pane.Rect.Height <> Math.Max(ClientSize.Height, 10) Then
                Using bmp As New Bitmap(1, 1)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        _pane = BuildPane(g, ClientRectangle)
                    End Using
                End Using
            End If
            Return _pane
        End Function

        Private Function IsPie() As Boolean
            Return _chartGroups(0).ChartType = Chart2DTypeEnum.Pie
        End Function

#End Region

#Region "Painting"

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            _pane = DrawChart(e.Graphics, ClientRectangle)
            If _drag = DragMode.Zoom Then
                Using pen As New Pen(Color.Black)
                    pen.DashStyle = Drawing2D.DashStyle.Dot
                    e.Graphics.DrawRectangle(pen, DragRectangle())
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Function DrawChart(ByVal g As Graphics, ByVal bounds As Rectangle) As GraphPane
            g.SmoothingMode = If(_useAntiAliasedGraphics, Drawing2D.SmoothingMode.AntiAlias, Drawing2D.SmoothingMode.Default)
            g.TextRenderingHint = If(_useAntiAliasedText, Drawing.Text.TextRenderingHint.AntiAlias, Drawing.Text.TextRenderingHint.SystemDefault)
            Dim pane As GraphPane = BuildPane(g, bounds)
            pane.Draw(g)
            Return pane
        End Function

#End Region

#Region "Zoom, pan and tooltips"

        Friend ReadOnly Property IsZoomed() As Boolean
            Get
                Return _zoomed
            End Get
        End Property

        Friend Sub ClearZoom()
            _zoomed = False
            Changed()
        End Sub

        Private Function DragRectangle() As Rectangle
            Return Rectangle.FromLTRB(Math.Min(_dragStart.X, _dragNow.X), Math.Min(_dragStart.Y, _dragNow.Y), Math.Max(_dragStart.X, _dragNow.X), Math.Max(_dragStart.Y, _dragNow.Y))
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If CanFocus Then Focus()
            HideTip()
            ' Zoom and pan are bound to fixed keys here: the left button with Shift alone zooms
            ' and with Control alone pans, and only Interaction.Enabled is read, while C1Chart
            ' lets the buttons and keys for each action be configured.
            If _interaction.Enabled AndAlso e.Button = MouseButtons.Left AndAlso Not IsPie() Then
                Dim pane As GraphPane = CurrentPane()
                If pane IsNot Nothing AndAlso pane.Chart.Rect.Contains(e.Location) Then
                    If Control.ModifierKeys = Keys.Shift Then
                        _drag = DragMode.Zoom
                    ElseIf Control.ModifierKeys = Keys.Control Then
                        _drag = DragMode.Pan
                        _panPane = pane
                        _zx0 = pane.XAxis.Scale.Min : _zx1 = pane.XAxis.Scale.Max
                        _zy0 = pane.YAxis.Scale.Min : _zy1 = pane.YAxis.Scale.Max
                        _zoomed = True
                    End If
                    _dragStart = e.Location
                    _dragNow = e.Location
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Select Case _drag
                Case DragMode.Zoom
                    _dragNow = e.Location
                    Invalidate()
                Case DragMode.Pan
                    ' The pane from the start of the drag maps pixel steps to data steps (the
                    ' mapping is linear, so its offset does not matter).
                    Dim x0, y0, x1, y1 As Double
                    _panPane.ReverseTransform(New PointF(_dragNow.X, _dragNow.Y), x0, y0)
                    _panPane.ReverseTransform(New PointF(e.X, e.Y), x1, y1)
                    _dragNow = e.Location
                    _zx0 -= x1 - x0 : _zx1 -= x1 - x0
                    _zy0 -= y1 - y0 : _zy1 -= y1 - y0
                    Changed()
                Case Else
                    If e.Button = MouseButtons.None Then UpdateTip(e.Location)
            End Select
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If _drag = DragMode.Zoom Then
                _dragNow = e.Location
                Dim r As Rectangle = DragRectangle()
                Dim pane As GraphPane = CurrentPane()
                If r.Width > 4 AndAlso r.Height > 4 AndAlso pane IsNot Nothing Then
                    Dim ax, ay, bx, by As Double
                    pane.ReverseTransform(New PointF(r.Left, r.Bottom), ax, ay)
                    pane.ReverseTransform(New PointF(r.Right, r.Top), bx, by)
                    _zx0 = Math.Min(ax, bx) : _zx1 = Math.Max(ax, bx)
                    _zy0 = Math.Min(ay, by) : _zy1 = Math.Max(ay, by)
                    _zoomed = True
                End If
            End If
            If _drag <> DragMode.None Then
                _drag = DragMode.None
                _panPane = Nothing
                Changed()
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            HideTip()
            MyBase.OnMouseLeave(e)
        End Sub

        Friend Sub HideTip()
            If _tip IsNot Nothing AndAlso _tipText.Length > 0 Then _tip.Hide(Me)
            _tipText = ""
        End Sub

        ''' <summary>Shows the series and values of the point under the mouse, if any.</summary>
        Private Sub UpdateTip(ByVal location As Point)
            ' The tip text is built here from the series label and the point's values, while
            ' C1Chart takes it from each series' TooltipText.
            If Not _toolTip.Enabled Then Return
            Dim text As String = ""
            Dim pane As GraphPane = CurrentPane()
            If pane IsNot Nothing Then
                Dim nearest As Object = Nothing
                Dim index As Integer
                Using g As Graphics = CreateGraphics()
                    If pane.FindNearestObject(location, g, nearest, index) Then
                        Dim curve As CurveItem = TryCast(nearest, CurveItem)
                        If curve IsNot Nothing Then text = TipText(pane, curve, index)
                    End If
                End Using
            End If
            If text = _tipText Then Return
            HideTip()
            If text.Length = 0 Then Return
            If _tip Is Nothing Then _tip = New System.Windows.Forms.ToolTip()
            _tipText = text
            _tip.Show(text, Me, location.X + 12, location.Y + 18)
        End Sub

#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _tip IsNot Nothing Then
                _tip.Dispose()
                _tip = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
