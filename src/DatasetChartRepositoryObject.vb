' Builds and renders C1Chart charts from repository result tables. A DatasetChartRepositoryObject
' holds handles to data objects and one DataSeries per X/Y column pair, resolves each handle
' through the repository (caching result objects), and on Render fills the chart's first chart
' group. Before plotting, it picks one X-axis kind for all series; for string axes it collates a
' shared sorted label list, and the label positions become the X values. BuildRule turns an alarm
' zone back into a rule over the same columns, so it depends on the axis kind and label arrays
' left by the last PopulatePointData. DataSeries, its column and visual-settings classes, and
' DataSeriesCollection carry the per-series configuration, which is cloned when the chart is
' executed.
Imports System.Collections.Specialized
Imports C1.Win.C1Chart

Public Class DatasetChartRepositoryObject
    Inherits MutableRepositoryObject
    Implements IRepositoryObjectExecutable

    ''' <summary>
    ''' Kind of X axis chosen for the whole chart; every series is plotted with the same kind, and
    ''' String maps each value to its position in XCategoricalLables.
    ''' </summary>
    Private Enum AxisType
        Numeric
        [Date]
        [String]
    End Enum
    Public Series As New DataSeriesCollection
    Public DataObjectHandles As New RepositoryObjectHandleCollection
    ''' <summary>
    ''' Cache of resolved data objects, filled by DataObject with only objects that implement
    ''' IRepositoryObjectResult.
    ''' </summary>
    Private _referencedObjects As New RepositoryObjectCollection
    ''' <summary>
    ''' Set by determineAxisType on each PopulatePointData and read later by BuildRule, so BuildRule
    ''' follows the most recent render.
    ''' </summary>
    Private XAxisType As AxisType = AxisType.String
    ''' <summary>
    ''' Union of the X values of all series as strings, sorted, with "NULL" at index 0 when any
    ''' series has a null X; a label's index is the X coordinate plotted for it.
    ''' </summary>
    Private XCategoricalLables() As String
    ' index of the null lable in the array XCategoricalLables (if not equal to -1) 
    Private XCategoricalNullLableIndex As Integer = -1
    ''' <summary>
    ''' One entry per series in Series order: that series' distinct non-null X values as strings, or
    ''' Nothing when it had none or its values could not be read.
    ''' </summary>
    Private XCategoricalSeriesLables()() As String
    ''' <summary>
    ''' Parallel to Series: True where that series had at least one DBNull X value.
    ''' </summary>
    Private XCategoricalSeriesContainsNull() As Boolean
    Public ChartType As ChartType  ' the type of chart
    Public ShowLegends As Boolean

    ''' <summary>
    ''' Creates a new chart collection with the given repository
    ''' </summary>
    ''' <param name="rep">Repository to use for default chart object handling.</param>
    ''' <remarks>To create a collection for a specific object handle use <see cref="DatasetChartRepositoryObject(Repository, RepositoryObjectHandleCollection)" /></remarks>
    Sub New(ByVal rep As Repository)
        Me.New()
        Me.Repository = rep
    End Sub

    ''' <summary>
    ''' Create a new chart for a specific Grid or Chart
    ''' </summary>
    ''' <param name="rep">Repository</param>
    ''' <param name="hands">The handles of the report objects for the grid or chart collection</param>
    ''' <remarks></remarks>
    Sub New(ByVal rep As Repository, ByVal hands As RepositoryObjectHandleCollection)
        Me.New(rep)
        Me.DataObjectHandles = hands.DeepClone
        ' Creates a default series for each handle whose result has a usable numeric column;
        ' handles that yield none stay referenced without a series.
        Me.AddDataSeries()
    End Sub

    Public Sub New()
        MyBase.New()
        Me.Description = "New Chart"
    End Sub

    ''' <summary>
    ''' Each handle overwrites Description, so the chart ends up titled after the last handle. A
    ''' failure for one handle is logged and skipped, and the other handles still get series.
    ''' </summary>
    Private Sub AddDataSeries()
        Try
            For Each hand As RepositoryObjectHandle In DataObjectHandles
                Me.Description = hand.Description
                Dim s As DataSeries = Nothing
                Try
                    s = CreateHintedDataSeries(hand)
                Catch ex As Exception
                    TraceLog.Log(ex)
                End Try

                'If the result is a 'chart-hinted' dataset, create a default visible series from the first column.
                If s IsNot Nothing Then
                    Series.Add(s)
                End If
            Next

            ' Legends are shown by default only when more than one series was created.
            If Series.Count > 1 Then
                ShowLegends = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function AddDataSeries(ByVal hand As RepositoryObjectHandle) As DataSeries
        Try
            ' The handle is added before the series is built, so it stays in DataObjectHandles
            ' even when building fails and Nothing is returned.
            Me.DataObjectHandles.Add(hand)
            Dim s As DataSeries = CreateHintedDataSeries(hand)

            ' Without a recognisable numeric column, a series with no column names set is added,
            ' so the source still has a series.
            If s Is Nothing Then
                s = New DataSeries(hand)
            End If

            Me.Series.Add(s)

            Return s
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Needs at least two columns and looks only at the first two: if column 1 is numeric it is Y
    ''' and column 0 is X; otherwise, if column 0 is numeric, the roles swap. For example, (Region
    ''' As String, Sales As Double) gives X=Region, Y=Sales. Any other shape gives Nothing. A handle
    ''' that resolves to Nothing throws here, and callers catch it.
    ''' </summary>
    Private Function CreateHintedDataSeries(ByVal hand As RepositoryObjectHandle) As DataSeries
        Dim r = Me.DataObjectResults(hand)
        Dim s As DataSeries = Nothing

        If r.Result.Columns.Count >= 2 Then
            If DatasetHelper.IsNumeric(r.Result.Columns(1).DataType) Then
                s = New DataSeries(hand, r.Result.Columns(0).ColumnName, r.Result.Columns(1).ColumnName)
            ElseIf DatasetHelper.IsNumeric(r.Result.Columns(0).DataType) Then
                s = New DataSeries(hand, r.Result.Columns(1).ColumnName, r.Result.Columns(0).ColumnName)
            End If
        End If

        If s IsNot Nothing Then
            s.Description = hand.Description
        End If
        Return s
    End Function


    Public Sub DeleteDataSource(ByVal hand As RepositoryObjectHandle)
        Try
            Me.DataObjectHandles.Remove(hand)
            Dim s As DataSeries
            ' Walks backwards so RemoveAt does not shift indexes still to be visited; every series
            ' sourced from the handle is removed.
            For index As Integer = Me.Series.Count - 1 To 0 Step -1
                s = Me.Series(index)
                If s.SourceIdentifier.Equals(hand) Then
                    Me.Series.RemoveAt(index)
                End If
            Next

        Catch ex As Exception
            Replay.TraceLog.Log(ex)
        End Try

    End Sub
    Public Overrides Function References() As RepositoryObjectHandleCollection
        ' Returns the live collection itself rather than a new one.
        Return Me.DataObjectHandles
    End Function

    <System.Xml.Serialization.XmlIgnore()> _
    Default Public ReadOnly Property DataObject(ByVal hand As RepositoryObjectHandle) As RepositoryObject
        Get
            ' Checks the cache first. On a miss the repository is asked, and the object is cached
            ' only when it is a result object, so other objects are fetched again on each call.
            Dim o As RepositoryObject = _referencedObjects(hand)
            If o Is Nothing Then
                o = Me.Repository.TryGetObject(hand)
                If o IsNot Nothing Then
                    If TypeOf o Is IRepositoryObjectResult Then
                        Me._referencedObjects.Add(o)
                    End If
                End If
            End If
            Return o
        End Get
    End Property

    Public ReadOnly Property DataObjectResults(ByVal hand As RepositoryObjectHandle) As IRepositoryObjectResult
        Get
            ' DirectCast throws InvalidCastException when the handle resolves to an object that is
            ' not a result; Nothing passes through as Nothing.
            Return DirectCast(Me.DataObject(hand), IRepositoryObjectResult)
        End Get
    End Property

    ''' <summary>
    ''' Examine the datasource of every series to determine the best data type for the x axis.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub determineAxisType()
        Try
            ' The first series fixes the type, and any disagreement collapses to String. With no
            ' series, Series(0) throws, the exception is swallowed and XAxisType keeps its
            ' previous value.
            XAxisType = determineAxisType(Me.Series(0))
            Dim axisType2 As AxisType
            For index As Integer = 1 To Me.Series.Count - 1
                axisType2 = determineAxisType(Me.Series(index))
                ' If one series has different x axis type from the first one, just treat everything as a string
                If axisType2 <> XAxisType Then
                    XAxisType = AxisType.String
                    Exit Sub
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If the lookup throws, the exception is swallowed and the function returns the enum default,
    ''' Numeric.
    ''' </summary>
    Private Function determineAxisType(ByVal s As DataSeries) As AxisType
        Try
            Dim r As IRepositoryObjectResult = Me.DataObjectResults(s.SourceIdentifier)
            Dim dt As DataTable = r.Result
            Return determineAxisType(dt.Columns(s.XColumn.ColumnName).DataType)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Only DateTime and String are special; every other column type, including Boolean, counts as
    ''' numeric.
    ''' </summary>
    Private Function determineAxisType(ByVal t As Type) As AxisType

        If t Is GetType(DateTime) Then
            Return AxisType.Date
        ElseIf t Is GetType(String) Then
            Return AxisType.String
        Else
            Return AxisType.Numeric
        End If
    End Function

    ''' <summary>
    ''' Example: labels {"NULL","c","a","b"} become {"NULL","a","b","c"}; the sort starts at index 1
    ''' so "NULL" stays first. Because GetXCategoricalsAsStrings already puts "NULL" at index 0, the
    ''' swap leaves it there.
    ''' </summary>
    Private Sub collateXCategoricals()
        GetXCategoricalsAsStrings()

        ' move the NULL to the first position if the array contains null
        If XCategoricalNullLableIndex >= 0 Then
            XCategoricalLables(XCategoricalNullLableIndex) = XCategoricalLables(0)
            XCategoricalLables(0) = "NULL"
            XCategoricalNullLableIndex = 0
            Array.Sort(XCategoricalLables, 1, XCategoricalLables.Length - 1)
        Else
            Array.Sort(XCategoricalLables)
        End If
    End Sub

    Private Sub GetXCategoricalsAsStrings()
        Try
            Dim XCategoricalLablesOfSeries As New Generic.Dictionary(Of String, String)

            ' XCategoricalSeriesLables is replaced by LablesList below, while
            ' XCategoricalSeriesContainsNull keeps one slot per series.
            ReDim XCategoricalSeriesLables(Me.Series.Count - 1)
            ReDim XCategoricalSeriesContainsNull(Me.Series.Count - 1)

            Dim LablesList As Generic.List(Of String())
            LablesList = New Generic.List(Of String())
            Dim containsNull As Boolean = False
            ' Position of the current series in Series, used to keep the per-series arrays
            ' aligned.
            Dim index As Integer
            For Each s As DataSeries In Me.Series
                Dim dic As IDictionary = Me.GetXCategoricals(s)

                If dic IsNot Nothing AndAlso dic.Count > 0 Then
                    Dim keys As ICollection = dic.Keys
                    Dim count As Integer = keys.Count
                    Dim list As New Generic.List(Of String)


                    For Each o As Object In keys
                        ' DBNull keys are not stored as labels; they only set the flags, and a
                        ' single shared "NULL" label is added afterwards.
                        If o Is DBNull.Value Then
                            containsNull = True
                            XCategoricalSeriesContainsNull(index) = True
                        Else
                            Dim key As String = o.ToString
                            list.Add(key)

                            ' The dictionary serves as a set that merges values across series, so
                            ' a value present in several series yields one label.
                            If (Not XCategoricalLablesOfSeries.ContainsKey(key)) Then
                                XCategoricalLablesOfSeries.Add(key, Nothing)
                            End If
                        End If
                    Next

                    LablesList.Add(list.ToArray)
                Else
                    ' A Nothing entry keeps the list aligned with Series when a series has no
                    ' values.
                    LablesList.Add(Nothing)
                End If
                index += 1
            Next

            ' Example: series 1 X values {b, a, DBNull} and series 2 {c, a} give
            ' XCategoricalLables {"NULL", b, a, c}, unsorted until collateXCategoricals, and
            ' per-series lists {b, a} and {c, a}.
            If containsNull Then
                ReDim XCategoricalLables(XCategoricalLablesOfSeries.Keys.Count)
                XCategoricalLablesOfSeries.Keys.CopyTo(XCategoricalLables, 1)
                XCategoricalNullLableIndex = 0
                XCategoricalLables(0) = "NULL"
            Else
                ReDim XCategoricalLables(XCategoricalLablesOfSeries.Keys.Count - 1)
                XCategoricalNullLableIndex = -1
                XCategoricalLablesOfSeries.Keys.CopyTo(XCategoricalLables, 0)
            End If
            XCategoricalSeriesLables = LablesList.ToArray

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Function GetXCategoricals(ByVal s As DataSeries) As IDictionary
        Try
            Dim r As IRepositoryObjectResult = Me.DataObjectResults(s.SourceIdentifier)
            Dim dc As New HybridDictionary

            Dim dt As DataTable = r.Result
            ' When the series has an enabled rule tree, only the rows it exports are considered,
            ' matching what PopulatePointData plots.
            If s.RuleTreeEnabled AndAlso s.RuleTree IsNot Nothing Then
                Dim dt2 As DataTable = s.RuleTree.ExportRows(dt, False)
                DatasetHelper.GetUniqueValues(dc, dt2.Columns(s.XColumn.ColumnName))
            Else
                DatasetHelper.GetUniqueValues(dc, dt.Columns(s.XColumn.ColumnName))
            End If

            Return dc
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    Private Sub setCharType(ByVal chart As C1Chart)
        ' The ChartType value is matched to Chart2DTypeEnum by name; a name missing from that enum
        ' makes Parse throw, which Render logs.
        chart.ChartGroups(0).ChartType = CType([Enum].Parse(GetType(C1.Win.C1Chart.Chart2DTypeEnum), Me.ChartType.ToString), C1.Win.C1Chart.Chart2DTypeEnum)
    End Sub
    ''' <summary>
    ''' Renders all visible series 
    ''' and collates category labels on the category axis
    ''' </summary>
    ''' <param name="chart">Chart object to render data in</param>
    ''' <remarks></remarks>
    Public Sub Render(ByVal chart As C1Chart)
        Try
            ' Reset clears earlier series and settings; the colour generation mode is then set to
            ' a fixed value and restored to its previous value.
            chart.Reset()
            Dim cg As C1.Win.C1Chart.ColorGeneration = chart.ColorGeneration
            chart.ColorGeneration = CType(3, C1.Win.C1Chart.ColorGeneration)
            chart.ColorGeneration = cg

            chart.UseAntiAliasedText = True
            chart.UseAntiAliasedGraphics = True

            chart.BackColor = Drawing.Color.White
            chart.Header.Text = Me.Description
            setCharType(chart)
            ' Y starts at zero for every chart type.
            chart.ChartArea.AxisY.Min = 0

            If Me.ChartType = ChartType.Pie Then
                ' Pie charts always show the legend, since each slice is labelled by its X value.
                Me.PopulatePiePointData(chart)
                chart.Legend.Visible = True
            Else
                Me.PopulatePointData(chart)
                chart.Legend.Visible = Me.ShowLegends
            End If

            ' For categorical axes, minor tick spacing is not computed automatically.
            If XAxisType = AxisType.String Then
                chart.ChartArea.AxisX.AutoMinor = False
            End If


        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses only the first series: the loop exits after one pass, and if that series is hidden
    ''' nothing is added. Each row becomes its own one-point chart series, so a five-row table gives
    ''' five slices labelled by X value. A null X is shown as "NULL", and a null Y leaves the
    ''' point's value unset.
    ''' </summary>
    Public Sub PopulatePiePointData(ByVal chart As C1Chart)
        For Each s As DataSeries In Series
            If s.VisualSettings.Visible = False Then Exit For
            Dim dt As DataTable = Me.DataObjectResults(s.SourceIdentifier).Result
            Dim dcx As DataColumn = dt.Columns(s.XColumn.ColumnName)
            Dim dcy As DataColumn = dt.Columns(s.YColumn.ColumnName)
            Dim dv As DataView
            If s.RuleTreeEnabled AndAlso s.RuleTree IsNot Nothing Then
                dv = New DataView(s.RuleTree.ExportRows(dt, False))
            Else
                dv = New DataView(dt)
            End If
            For index As Integer = 0 To dv.Count - 1
                Dim cds As ChartDataSeries = chart.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
                cds.PointData.Length = 1
                If dv(index).Row.IsNull(s.YColumn.ColumnName) = False Then cds.Y(0) = CSng(dv(index).Row(s.YColumn.ColumnName))
                If dv(index).Row.IsNull(s.XColumn.ColumnName) = False Then cds.Label = CStr(dv(index).Row(s.XColumn.ColumnName)) Else cds.Label = "NULL"
                cds.Display = CType(3, C1.Win.C1Chart.SeriesDisplayEnum)
            Next
            Exit Sub
        Next
    End Sub
    Public Sub PopulatePointData(ByVal chart As C1Chart)
        Try
            ' The axis type and collated labels must be computed before any series is filled,
            ' because per-series X values are indexes into XCategoricalLables.
            determineAxisType()
            If XAxisType = AxisType.String Then
                collateXCategoricals()
            End If

            chart.ChartGroups(0).ChartData.SeriesList.Clear()
            For Each s As DataSeries In Me.Series
                If TypeOf s Is DataSeries Then
                    Dim series As DataSeries = s
                    If series.VisualSettings.Visible Then
                        Dim cds As ChartDataSeries = chart.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
                        Me.populateVisualSettings(series.VisualSettings, cds)
                        Try
                            ' A failure in one series is logged; that chart series stays added,
                            ' possibly unfilled, and the remaining series continue.
                            Me.PopulatePointData(series, cds)
                        Catch ex As Exception
                            TraceLog.Log(ex)
                        End Try
                        cds.Display = CType(3, C1.Win.C1Chart.SeriesDisplayEnum)
                    End If
                End If

            Next

            ' Value label i is placed at X=i, matching the indexes written by PopulatePointData(s,
            ' cds).
            chart.ChartArea.AxisX.ValueLabels.Clear()
            Select Case XAxisType
                Case AxisType.String
                    chart.ChartArea.AxisX.AnnotationRotation = 45
                    chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
                    Dim labelIndex As Integer

                    For Each label As String In XCategoricalLables
                        chart.ChartArea.AxisX.ValueLabels.Add(labelIndex, label)
                        labelIndex += 1
                    Next

                Case AxisType.Date
                    chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.Values
                    chart.ChartArea.AxisX.AnnoFormat = C1.Win.C1Chart.FormatEnum.DateManual

                Case AxisType.Numeric
                    chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.Values
                    chart.ChartArea.AxisX.AnnoFormat = C1.Win.C1Chart.FormatEnum.NumericManual

            End Select
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only non-empty settings override the chart's defaults: a blank legend or Color.Empty leaves
    ''' the chart's own label or colour.
    ''' </summary>
    Public Sub populateVisualSettings(ByVal vs As DataSeriesVisualSettings, ByVal cds As C1.Win.C1Chart.ChartDataSeries)
        If vs.Legend <> "" Then
            cds.Label = vs.Legend
        End If

        If vs.LineStyleColor.IsEmpty = False Then cds.LineStyle.Color = vs.LineStyleColor
        If vs.PlotStyleColor.IsEmpty = False Then cds.SymbolStyle.Color = vs.PlotStyleColor
    End Sub

    ''' <summary>
    ''' ByRef lets the caller receive the array for the current axis kind, while the other array
    ''' stays Nothing. String axes store label indexes as doubles.
    ''' </summary>
    Private Sub createXDataArray(ByRef daxn() As Double, ByRef daxd() As DateTime, ByVal numRows As Integer)
        Select Case Me.XAxisType
            Case AxisType.Date
                daxd = CType(Array.CreateInstance(GetType(DateTime), numRows), DateTime())
            Case AxisType.Numeric
                daxn = CType(Array.CreateInstance(GetType(Double), numRows), Double())
            Case AxisType.String
                daxn = CType(Array.CreateInstance(GetType(Double), numRows), Double())
        End Select
    End Sub

    ''' <summary>
    ''' Overload with a length: sorts only the first length entries and trims both axes to that
    ''' length; string axes keep row order.
    ''' </summary>
    Private Sub copyAxisData(ByVal daxn() As Double, ByVal daxd() As DateTime, ByVal day() As Double, ByVal cds As ChartDataSeries, ByVal length As Integer)
        Select Case Me.XAxisType
            Case AxisType.Date
                Array.Sort(daxd, day, 0, length)
                cds.X.CopyDataIn(daxd)
            Case AxisType.Numeric
                Array.Sort(daxn, day, 0, length)
                cds.X.CopyDataIn(daxn)
            Case AxisType.String
                cds.X.CopyDataIn(daxn)
        End Select
        cds.Y.CopyDataIn(day)
        cds.X.Length = length
        cds.Y.Length = length
    End Sub

    ''' <summary>
    ''' Array.Sort with a second array reorders Y together with X, keeping each point's pair intact;
    ''' string axes are sorted by label index, so points follow the collated label order.
    ''' </summary>
    Private Sub copyAxisData(ByVal daxn() As Double, ByVal daxd() As DateTime, ByVal day() As Double, ByVal cds As ChartDataSeries)
        Select Case Me.XAxisType
            Case AxisType.Date
                Array.Sort(daxd, day)
                cds.X.CopyDataIn(daxd)
            Case AxisType.Numeric, AxisType.String
                Array.Sort(daxn, day)
                cds.X.CopyDataIn(daxn)
        End Select
        cds.Y.CopyDataIn(day)
    End Sub
    ''' <summary>
    ''' Sets the internal objects point arrays using the given data.
    ''' Does additional work to aggregate points and set axis properties.
    ''' </summary>
    ''' <param name="s">Series whose data source holds the point data.</param>
    ''' <param name="cds">Internal Data Series which will hold the data.</param>
    ''' <remarks></remarks>
    Public Sub PopulatePointData(ByVal s As DataSeries, ByVal cds As C1.Win.C1Chart.ChartDataSeries)
        ' Rows come from the rule-tree export when one is enabled, otherwise from the whole result
        ' table.
        Dim dt As DataTable = Me.DataObjectResults(s.SourceIdentifier).Result
        Dim dv As DataView
        If s.RuleTreeEnabled AndAlso s.RuleTree IsNot Nothing Then
            dv = New DataView(s.RuleTree.ExportRows(dt, False))
        Else
            dv = New DataView(dt)
        End If

        Dim xc As DataColumn = dv.Table.Columns(s.XColumn.ColumnName)
        Dim yc As DataColumn = dv.Table.Columns(s.YColumn.ColumnName)
        Dim numRows As Integer = dv.Count


        ' One Y slot per row; the X array of the matching kind is allocated by createXDataArray.
        Dim day(numRows - 1) As Double
        Dim daxn() As Double = Nothing
        Dim daxd() As DateTime = Nothing
        Me.createXDataArray(daxn, daxd, numRows)

        Dim lastLabelIndex As Integer
        If XAxisType = AxisType.String Then
            ' Last valid label index, used as the count for IndexOf below; with start 1 the search
            ' covers indexes 1 through Length-1.
            lastLabelIndex = Me.XCategoricalLables.Length - 1
        End If

        For index As Integer = 0 To dv.Count - 1
            Dim dr As DataRow = dv(index).Row()
            If dr.IsNull(yc) Then
                ' Null Y values become Single.MinValue rather than being skipped, so every row
                ' keeps a point.
                day(index) = Single.MinValue
            Else
                day(index) = CType(dr(yc), Double)
            End If

            Select Case XAxisType
                Case AxisType.Date
                    Dim xval As DateTime

                    If dr.IsNull(xc) Then
                        ' Null dates plot at DateTime.MinValue, and null numbers at 0.
                        xval = DateTime.MinValue
                    Else
                        xval = CType(dr(xc), Date)
                    End If
                    daxd(index) = xval
                Case AxisType.Numeric
                    Dim xval As Double

                    If dr.IsNull(xc) Then
                        xval = 0
                    Else
                        xval = CType(dr(xc), Double)
                    End If
                    daxn(index) = xval
                Case AxisType.String
                    ' Null X maps to position 0, which holds "NULL" when any series had a null.
                    If dr.IsNull(xc) Then
                        daxn(index) = 0
                    Else
                        Dim xval As String
                        xval = dr(xc).ToString
                        If Me.XCategoricalNullLableIndex < 0 Then
                            ' Example: with labels {"NULL","a","b","c"} and value "b", the search
                            ' over indexes 1..3 returns 2, so the point plots at X=2; a value not
                            ' found gives -1.
                            daxn(index) = Array.IndexOf(Me.XCategoricalLables, xval.ToString)
                        Else
                            daxn(index) = Array.IndexOf(Me.XCategoricalLables, xval.ToString, 1, lastLabelIndex)
                        End If
                    End If
            End Select
        Next

        copyAxisData(daxn, daxd, day, cds)
    End Sub


    ''' <summary>
    ''' Builds a two-condition rule from an alarm zone: Y within the zone's lower and upper extents,
    ''' and X within its near and far extents, read according to the current axis kind. It relies on
    ''' XAxisType and the label arrays from the last PopulatePointData.
    ''' </summary>
    Public Function BuildRule(ByVal chart As C1Chart, ByVal az As C1.Win.C1Chart.AlarmZone, ByVal series As DataSeries) As RuleTreeConditionalRule
        Dim rule As New RuleTreeConditionalRule()
        Dim scalarRng As RuleTreeScalarRangeCondition

        Dim xMD As New AnsiMetaDataObject()
        Dim yMD As New AnsiMetaDataObject()

        yMD.Column = series.YColumn.ColumnName

        xMD.Column = series.XColumn.ColumnName
        scalarRng = New RuleTreeScalarRangeCondition(yMD, az.LowerExtent, az.UpperExtent, False)

        Dim arcRng As RuleTreeCondition
        Select Case XAxisType
            Case AxisType.Date
                ' Zone extents are chart doubles; for date axes they are converted with
                ' DateTime.FromOADate.
                arcRng = New RuleTreeScalarRangeCondition(xMD, DateTime.FromOADate(az.NearExtent), DateTime.FromOADate(az.FarExtent), False)
            Case AxisType.Numeric
                arcRng = New RuleTreeScalarRangeCondition(xMD, az.NearExtent, az.FarExtent, False)
            Case AxisType.String
                ' The series' index in Series selects its own label list and null flag.
                Dim seriesIndex As Integer = Me.Series.IndexOf(series)
                Dim seriesXCategoricalLables As String() = Me.XCategoricalSeriesLables(seriesIndex)

                ' A series with no X labels gets the rule back with no conditions.
                If (seriesXCategoricalLables Is Nothing) Then Return rule

                Dim li2, li As Integer
                ' Example: near 0.4 and far 2.7 give li=1 and li2=2, so only whole label positions
                ' inside the zone count, clamped to 0 and the last label.
                li = Math.Max(CInt(Math.Ceiling(az.NearExtent)), 0)
                li2 = Math.Min(CInt(Math.Floor(az.FarExtent)), Me.XCategoricalLables.Length - 1)

                ' Nulls are allowed only when the series had null X values and the NULL slot lies
                ' within the zone.
                Dim AllowNulls As Boolean = If(Me.XCategoricalSeriesContainsNull(seriesIndex) AndAlso li <= Me.XCategoricalNullLableIndex AndAlso Me.XCategoricalNullLableIndex <= li2, True, False)

                Dim values(seriesXCategoricalLables.Length - 1) As Boolean
                Dim tempIndex As Integer

                ' Each global label in range is looked up in the series' own list and its flag
                ' there is set; labels the series lacks are ignored.
                For index As Integer = li To li2
                    tempIndex = Array.IndexOf(seriesXCategoricalLables, Me.XCategoricalLables(index))
                    If (tempIndex >= 0) Then
                        values(tempIndex) = True
                    End If
                Next
                arcRng = New RuleTreeInListCondition(xMD, seriesXCategoricalLables, values, AllowNulls)
            Case Else
                Throw New ArgumentException("Unknown Axis type" & Me.XAxisType.ToString)
        End Select


        rule.Conditions.Add(scalarRng)
        rule.Conditions.Add(arcRng)

        Return rule
    End Function


    ''' <summary>
    ''' Registers the clone with the context before remapping. It then gives the clone new handles
    ''' through CloneAndRenameClonedObjectHandle and clones every series with its source remapped
    ''' through CloneClonedObjectHandle, then persists it. Any failure is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
        Try
            Dim newScatter As DatasetChartRepositoryObject = DirectCast(Me.Clone, DatasetChartRepositoryObject)
            context.AddClonedObject(Me, newScatter)
            newScatter.DataObjectHandles = New RepositoryObjectHandleCollection
            For Each dataHandle As RepositoryObjectHandle In Me.DataObjectHandles
                newScatter.DataObjectHandles.Add(context.CloneAndRenameClonedObjectHandle(dataHandle))
            Next
            newScatter.Series = New DataSeriesCollection
            For Each serie As DataSeries In Me.Series
                Dim ns As DataSeries = serie.Clone
                ns.SourceIdentifier = context.CloneClonedObjectHandle(ns.SourceIdentifier)
                newScatter.Series.Add(ns)
            Next

            newScatter.Persist()

            Return newScatter
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' One plotted series: a source handle, the X and Y column names in that source's result table, an
''' optional row filter used when RuleTreeEnabled is set, and visual settings.
''' </summary>
Public Class DataSeries
    Public SourceIdentifier As RepositoryObjectHandle
    Public XColumn As DataSeriesColumn
    Public YColumn As DataSeriesColumn
    Public VisualSettings As DataSeriesVisualSettings
    Public RuleTree As RuleTree
    Public RuleTreeEnabled As Boolean
    Public IncludeNull As Boolean

    ''' <summary>
    ''' Stored as the legend text, so setting the description renames the series in the chart
    ''' legend.
    ''' </summary>
    Property Description() As String
        Get
            Return Me.VisualSettings.Legend
        End Get
        Set(ByVal Value As String)
            Me.VisualSettings.Legend = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates empty column and settings objects, so Description and the column fields are never
    ''' Nothing after construction.
    ''' </summary>
    Public Sub New()
        Me.XColumn = New DataSeriesColumn
        Me.YColumn = New DataSeriesColumn
        Me.VisualSettings = New DataSeriesVisualSettings
    End Sub

    Public Sub New(ByVal source As RepositoryObjectHandle)
        Me.New()
        Me.SourceIdentifier = source
    End Sub

    Public Sub New(ByVal source As RepositoryObjectHandle, ByVal xColumnName As String, ByVal yColumnName As String)
        Me.New()
        Me.SourceIdentifier = source
        Me.XColumn.ColumnName = xColumnName
        Me.YColumn.ColumnName = yColumnName
    End Sub

    Public Sub New(ByVal source As RepositoryObjectHandle, ByVal xColumnName As String, ByVal yColumnName As String, ByVal ruleTree As RuleTree)
        Me.New(source, xColumnName, yColumnName)
        Me.RuleTree = ruleTree
    End Sub

    Public Function Clone() As DataSeries
        ' Calls Clone on the handle, DeepClone on any rule tree and Clone on the visual settings;
        ' the column objects are rebuilt from their names.
        Dim cloneDataSeries As New DataSeries(CType(Me.SourceIdentifier.Clone, RepositoryObjectHandle), Me.XColumn.ColumnName, Me.YColumn.ColumnName)
        If Not Me.RuleTree Is Nothing Then
            cloneDataSeries.RuleTree = Me.RuleTree.DeepClone
        End If
        cloneDataSeries.RuleTreeEnabled = Me.RuleTreeEnabled
        cloneDataSeries.VisualSettings = Me.VisualSettings.Clone
        Return cloneDataSeries
    End Function
End Class

Public Class DataSeriesColumn
    Public ColumnName As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal columnName As String)
        Me.New()
        Me.ColumnName = columnName
    End Sub

    Public Function Clone() As DataSeriesColumn
        Return DirectCast(Me.MemberwiseClone, DataSeriesColumn)
    End Function
End Class

''' <summary>
''' Colours are not serialized directly; the string properties below serialize them through
''' SerializationHelper under the LineStyleColor and PlotStyleColor element names.
''' </summary>
Public Class DataSeriesVisualSettings
    Public Legend As String = "New Series"
    Public Visible As Boolean = True

    <System.Xml.Serialization.XmlIgnore()> _
    Public LineStyleColor As Drawing.Color
    <System.Xml.Serialization.XmlIgnore()> _
    Public PlotStyleColor As Drawing.Color

    <System.Xml.Serialization.XmlElement("LineStyleColor")> _
    Public Property LineStyleColorString() As String
        Get
            Return SerializationHelper.SerializeColor(Me.LineStyleColor)
        End Get
        Set(ByVal value As String)
            Me.LineStyleColor = SerializationHelper.DeserializeColor(value)
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("PlotStyleColor")> _
    Public Property PlotStyleColorString() As String
        Get
            Return SerializationHelper.SerializeColor(Me.PlotStyleColor)
        End Get
        Set(ByVal value As String)
            Me.PlotStyleColor = SerializationHelper.DeserializeColor(value)
        End Set
    End Property

    ''' <summary>
    ''' A memberwise copy; the fields are a string, a Boolean and two Color structures.
    ''' </summary>
    Public Function Clone() As DataSeriesVisualSettings
        Return DirectCast(Me.MemberwiseClone, DataSeriesVisualSettings)
    End Function

End Class

Public Class DataSeriesCollection
    Inherits CollectionBase

    Public Sub Add(ByVal value As DataSeries)
        ' Nothing and a series already in the list are ignored, so adding the same series twice
        ' keeps one entry.
        If Not value Is Nothing AndAlso Not List.Contains(value) Then List.Add(value)
    End Sub

    Default Public Property Item(ByVal index As Integer) As DataSeries
        Get
            Return CType(List.Item(index), DataSeries)
        End Get
        Set(ByVal Value As DataSeries)
            List.Item(index) = Value
        End Set
    End Property

    Public Function IndexOf(ByVal value As DataSeries) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Remove(ByVal value As Object)
        List.Remove(value)
    End Sub
End Class

<Obsolete()> _
Public Class DataSeriesEventArgs
    Public Series As ChartDataSeries
    Public Sub New(ByVal series As ChartDataSeries)
        MyBase.New()
        Me.Series = series
    End Sub
End Class

''' <summary>
''' Marks columns with ExtendedProperties keys made from the prefix plus the hint name, for example
''' "DataSetChartHintXAxis".
''' </summary>
<Obsolete()> _
Public Class DataSetChartHint
    Public Const HintPrefix As String = "DataSetChartHint"
    Public Enum Hint
        XAxis
        YAxis
    End Enum
    ''' <summary>
    ''' Returns the first column carrying the hint key, or Nothing when none does or an error
    ''' occurs.
    ''' </summary>
    Public Shared Function FindHint(ByVal dt As DataTable, ByVal hint As DataSetChartHint.Hint) As DataColumn
        Try
            Dim hintString As String = HintPrefix & hint.ToString
            For Each dc As DataColumn In dt.Columns
                If dc.ExtendedProperties.ContainsKey(hintString) Then
                    Return dc
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Adds the key once with a Nothing value; repeated calls leave it unchanged.
    ''' </summary>
    Public Shared Sub ApplyHint(ByVal dc As DataColumn, ByVal hint As DataSetChartHint.Hint)
        Try
            Dim hintString As String = HintPrefix & hint.ToString
            If dc.ExtendedProperties.ContainsKey(hintString) = False Then dc.ExtendedProperties.Add(hintString, Nothing)
        Catch ex As Exception
        End Try
    End Sub
End Class
