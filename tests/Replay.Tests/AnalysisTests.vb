Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports C1.Win.C1Chart
Imports C1.Win.C1TrueDBGrid
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Charts, comparisons, merges, lists of values, aggregates and the profile wizard, run
''' in the program started on a repository whose favorites hold two results of a Firebird file:
''' PEOPLE_A and PEOPLE_B overlap in part, and CITY has repeats and nulls.
''' </summary>
<TestFixture>
Public Class AnalysisTests

#Region " Data, program and helpers "

    Private t As TestRepository
    Private src As FirebirdEmbeddedDataSource
    Private left As DataSourceTextCommand
    Private right As DataSourceTextCommand
    Private main As MainForm

    ' PEOPLE_B holds ids 4 to 9: Dan, Fay and Gus as in PEOPLE_A, Eve with another amount.
    <OneTimeSetUp>
    Public Sub StartOnData()
        t = New TestRepository
        src = New FirebirdEmbeddedDataSource(Path.Combine(t.Folder, "people.fdb"))
        FbConnection.CreateDatabase(src.ConnectionString("Native"), 4096, True, True)
        Using cn As New FbConnection(src.ConnectionString("Native"))
            cn.Open()
            For Each s As String In New String() {
                "CREATE TABLE PEOPLE_A (ID INTEGER, NAME VARCHAR(20), CITY VARCHAR(20), AMOUNT INTEGER)",
                "CREATE TABLE PEOPLE_B (ID INTEGER, NAME VARCHAR(20), CITY VARCHAR(20), AMOUNT INTEGER)",
                "INSERT INTO PEOPLE_A VALUES (1, 'Ann', 'Paris', 10)", "INSERT INTO PEOPLE_A VALUES (2, 'Bob', 'Paris', 20)",
                "INSERT INTO PEOPLE_A VALUES (3, 'Cid', 'Rome', 30)", "INSERT INTO PEOPLE_A VALUES (4, 'Dan', NULL, 40)",
                "INSERT INTO PEOPLE_A VALUES (5, 'Eve', NULL, 50)", "INSERT INTO PEOPLE_A VALUES (6, 'Fay', 'Oslo', 60)",
                "INSERT INTO PEOPLE_A VALUES (7, 'Gus', 'Paris', 70)",
                "INSERT INTO PEOPLE_B VALUES (4, 'Dan', NULL, 40)", "INSERT INTO PEOPLE_B VALUES (5, 'Eve', NULL, 55)",
                "INSERT INTO PEOPLE_B VALUES (6, 'Fay', 'Oslo', 60)", "INSERT INTO PEOPLE_B VALUES (7, 'Gus', 'Paris', 70)",
                "INSERT INTO PEOPLE_B VALUES (8, 'Hal', 'Rome', 80)", "INSERT INTO PEOPLE_B VALUES (9, 'Ivy', 'Lima', 90)"}
                Using c As New FbCommand(s, cn)
                    c.ExecuteNonQuery()
                End Using
            Next
        End Using
        src.Description = "People"
        src.Repository = t.Repository
        src.Persist()
        left = Run("SELECT ID, NAME, CITY, AMOUNT FROM PEOPLE_A ORDER BY ID")
        right = Run("SELECT ID, NAME, CITY, AMOUNT FROM PEOPLE_B ORDER BY ID")
        Dim fav As RepositoryFolder = UserFavoritesFolder.Folder(t.Repository)
        fav.Merge(HandlesOf(left, right))
        fav.Persist()
        main = StartProgram(t.FileName)
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        main.Close()
        ApplicationInfo.MainMDIWindow = Nothing
        t.Dispose()
    End Sub

    ' Each test leaves nothing unsaved, so the windows it opened close without asking. Mono's
    ' finalizer of a control left undisposed calls the window system, which crashes the run
    ' when it races the window thread; the collection here finalizes them while that waits.
    <TearDown>
    Public Sub CloseWindows()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot main AndAlso Not favorites.Contains(o)).ToArray
            f.Close()
        Next
        Application.DoEvents()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private ReadOnly Property rep() As Repository
        Get
            Return Repository.DefaultRepository
        End Get
    End Property

    Private Function Run(ByVal sql As String) As DataSourceTextCommand
        Dim c As New DataSourceTextCommand(src, sql)
        c.Repository = t.Repository
        c.Execute()
        Assert.IsNull(c.ErrorText, c.ErrorText)
        c.Persist()
        Return c
    End Function

    Private ReadOnly Property favorites() As Form()
        Get
            Return main.MdiChildren.Where(Function(f) f.Text.EndsWith("Favorites") OrElse f.Text = "Recent Analysis" OrElse f.Text = "Data Sources").ToArray
        End Get
    End Property

    ''' <summary>Selects the objects in the favorites window and clicks an entry of its context menu.</summary>
    Private Sub FolderMenu(ByVal text As String, ByVal ParamArray ros As RepositoryObject())
        Dim host As Form = main.MdiChildren.First(Function(f) f.Text.EndsWith("Favorites"))
        Dim rfc As RepositoryFolderControl = Controls(Of RepositoryFolderControl)(host).First
        Dim lv As ListView = CType(Member(rfc, "FolderListView"), ListView)
        Dim ids As String() = ros.Select(Function(o) o.Identifier).ToArray
        For Each lvi As ListViewItem In lv.Items
            lvi.Selected = ids.Contains(CType(lvi.Tag, RepositoryObjectHandle).Identifier)
        Next
        Dim cm As ContextMenu = CType(Invoke(rfc, "setupContextMenu", rfc.SelectedObjectHandles), ContextMenu)
        MenuItem(cm, text).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Opens the schema browser on an item and clicks an entry of its context menu.</summary>
    Private Sub BrowserMenu(ByVal item As AnsiMetaDataObject, ByVal text As String)
        EditorFormFactory.OpenDataSourceBrowser(src, item)
        Dim b As DataSourceObjectBrowserForm = Newest(Of DataSourceObjectBrowserForm)()
        Dim tree As TreeView = CType(Member(b, "DataSourceTreeView"), TreeView)
        MenuItem(CType(Invoke(b, "setupContextMenu", tree.SelectedNode), ContextMenu), text).PerformClick()
    End Sub

    Private Shared Function HandlesOf(ByVal ParamArray ros As RepositoryObject()) As RepositoryObjectHandleCollection
        Dim h As New RepositoryObjectHandleCollection
        For Each ro As RepositoryObject In ros
            h.Add(New RepositoryObjectHandle(ro))
        Next
        Return h
    End Function

    Private Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>Calls a private method of a form or control.</summary>
    Private Shared Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return o.GetType.GetMethod(name, AnyMember).Invoke(o, args)
    End Function

    ''' <summary>Raises a protected On... event method of a control, as the window system does.</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal onMethod As String, ByVal e As EventArgs)
        c.GetType.GetMethod(onMethod, AnyMember, Nothing, New Type() {e.GetType}, Nothing).Invoke(c, New Object() {e})
    End Sub

    Private Shared Sub ClickLink(ByVal l As Object)
        Raise(CType(l, LinkLabel), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(CType(l, LinkLabel).Links(0)))
    End Sub

    Private Shared Sub Click(ByVal o As Object, ByVal name As String)
        Dim item As Object = Member(o, name)
        If TypeOf item Is ToolStripItem Then
            CType(item, ToolStripItem).PerformClick()
        ElseIf TypeOf item Is MenuItem Then
            CType(item, MenuItem).PerformClick()
        Else
            CType(item, Button).PerformClick()
        End If
    End Sub

    Private Shared Sub Drop(ByVal target As Object, ByVal ParamArray ros As RepositoryObject())
        Dim data As New DataObject()
        data.SetData(GetType(RepositoryObjectHandleCollection), HandlesOf(ros))
        Raise(CType(target, Control), "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    Private Shared Function Newest(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    ''' <summary>The controls of this type in a form, the newest form first.</summary>
    Private Shared Function Hosted(Of T As Control)() As List(Of T)
        Return Application.OpenForms.Cast(Of Form).Reverse.SelectMany(Function(f) Controls(Of T)(f)).Distinct.ToList
    End Function

    Private Shared Function Controls(Of T As Control)(ByVal c As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each child As Control In c.Controls
            If TypeOf child Is T Then l.Add(CType(child, T))
            l.AddRange(Controls(Of T)(child))
        Next
        Return l
    End Function

    Private Shared Function MenuItem(ByVal m As Menu, ByVal text As String) As MenuItem
        Return m.MenuItems.Cast(Of MenuItem).First(Function(i) i.Text = text)
    End Function

    ''' <summary>The stored objects of a type, oldest first.</summary>
    Private Function Stored(Of T As RepositoryObject)() As List(Of T)
        Dim desc As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(T))
        Return rep.GetObjectsByType(desc).Items.Cast(Of RepositoryObjectHandle) _
            .Select(Function(h) rep.GetObject(h)).OfType(Of T).OrderBy(Function(o) o.CreationDate).ToList
    End Function

    ''' <summary>The column of a table as the schema browser reads it.</summary>
    Private Function Column(ByVal tableName As String, ByVal col As String) As AnsiMetaDataObject
        Return src.MetaData().MetaData(Table(tableName)).Cast(Of AnsiMetaDataObject).First(Function(c) c.Column = col)
    End Function

    Private Function Table(ByVal name As String) As AnsiMetaDataObject
        Return src.MetaData().MetaData().Cast(Of AnsiMetaDataObject).First(Function(o) o.Object = name)
    End Function

    ''' <summary>The rows of a grouped result as sorted "value=count" text, e.g. "NULL=2,Paris=3".</summary>
    Private Shared Function Counts(ByVal dt As DataTable) As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) If(r.IsNull(0), "NULL", r(0).ToString) & "=" & r(dt.Columns.Count - 1).ToString).OrderBy(Function(s) s))
    End Function

    Private Shared Function Values(ByVal dt As DataTable, ByVal col As String) As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) r(col).ToString))
    End Function

    Private Shared Function Sorted(ByVal dt As DataTable, ByVal col As String) As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) r(col).ToString).OrderBy(Function(v) v))
    End Function

#End Region

#Region " Charts "

    ' Tools > Chart opens an empty chart; a result dropped on it becomes a series.
    <Test>
    Public Sub NewChartTakesADroppedResult()
        Click(main, "ToolsChartMenuItem")
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Dim chart As C1Chart = CType(Member(f, "Chart"), C1Chart)
        Drop(chart, left)
        Assert.AreEqual(1, chart.ChartGroups(0).ChartData.SeriesList.Count)
        Assert.AreEqual(7, chart.ChartGroups(0).ChartData.SeriesList(0).Y.Length)
        Click(f, "SaveToolStripButton")
        rep.ClearCache()
        Dim saved As DatasetChartRepositoryObject = CType(rep.GetObject(CType(Member(f, "_dsc"), RepositoryObject).Identifier), DatasetChartRepositoryObject)
        Assert.AreEqual(left.Identifier, saved.Series(0).SourceIdentifier.Identifier)
    End Sub

    ' Yes to saving at close, when the save fails (its passphrase prompt cancelled), keeps the
    ' chart open with its edits; the properties window, hidden by its own close box, closes
    ' with the main window.
    <Test>
    Public Sub ChartStaysOpenWhenItsSaveFails()
        Click(main, "ToolsChartMenuItem")
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Drop(Member(f, "Chart"), left)
        Dim chart As RepositoryObject = CType(Member(f, "_dsc"), RepositoryObject)
        chart.EncryptionSettings = UnknownPassphrase()
        Pressing(AddressOf f.Close, "Yes", "Cancel")
        Assert.IsFalse(f.IsDisposed)
        chart.EncryptionSettings = New EncryptionSettings
        Pressing(AddressOf f.Close, "Yes")
        Assert.IsTrue(f.IsDisposed)

        Click(main, "ToolsChartMenuItem")
        Dim props As Form = CType(Invoke(Newest(Of DatasetChartForm)(), "PropertiesForm"), Form)
        Dim closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Raise(props, "OnFormClosing", closing)
        Assert.IsTrue(closing.Cancel)
        closing = New FormClosingEventArgs(CloseReason.MdiFormClosing, False)
        Raise(props, "OnFormClosing", closing)
        Assert.IsFalse(closing.Cancel)
    End Sub

    ' Two results chart as two bar series over the names of both (x NAME, y ID).
    <Test>
    Public Sub ChartOfTwoResultsSharesOneCategoryAxis()
        FolderMenu("&Chart...", left, right)
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Dim chart As C1Chart = CType(Member(f, "Chart"), C1Chart)
        Assert.AreEqual(2, chart.ChartGroups(0).ChartData.SeriesList.Count)
        Assert.AreEqual(9, chart.ChartArea.AxisX.ValueLabels.Count)
        Assert.IsTrue(chart.Legend.Visible)
        Assert.AreEqual(Chart2DTypeEnum.Bar, chart.ChartGroups(0).ChartType)
    End Sub

    ' The chart type and legend choices are saved and come back when the chart reopens.
    <Test>
    Public Sub EditedChartReopensAsSaved()
        FolderMenu("&Chart...", left, right)
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Dim types As ToolStripDropDownButton = CType(Member(f, "ChartTypeToolStripDropDownButton"), ToolStripDropDownButton)
        types.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "XYPlot").PerformClick()
        Click(f, "LegendsToolStripButton")
        Click(f, "SaveToolStripButton")
        Dim id As String = CType(Member(f, "_dsc"), RepositoryObject).Identifier
        f.Close()
        rep.ClearCache()
        Dim saved As DatasetChartRepositoryObject = CType(rep.GetObject(id), DatasetChartRepositoryObject)
        Assert.AreEqual(ChartType.XYPlot, saved.ChartType)
        Assert.IsFalse(saved.ShowLegends)
        Dim reopened As Form = EditorFormFactory.OpenDefaultEditor(saved)
        Application.DoEvents()
        Dim chart As C1Chart = CType(Member(reopened, "Chart"), C1Chart)
        Assert.AreEqual(Chart2DTypeEnum.XYPlot, chart.ChartGroups(0).ChartType)
        Assert.AreEqual(2, chart.ChartGroups(0).ChartData.SeriesList.Count)
    End Sub

    ' Save Image writes the format chosen in the file dialog's filter.
    <Test>
    Public Sub ChartImageIsWrittenInTheChosenFormat()
        FolderMenu("&Chart...", left, right)
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Dim dlg As SaveFileDialog = CType(Member(f, "SaveImageFileDialog"), SaveFileDialog)
        Dim render As ToolStripButton = CType(Member(f, "RenderToolStripButton"), ToolStripButton)
        Dim png As String = Path.Combine(t.Folder, "chart.png"), jpg As String = Path.Combine(t.Folder, "chart.jpg")
        dlg.FileName = png
        dlg.FilterIndex = 2
        AcceptDialog(AddressOf render.PerformClick)
        dlg.FileName = jpg
        dlg.FilterIndex = 1
        AcceptDialog(AddressOf render.PerformClick)
        Assert.AreEqual(New Byte() {&H89, &H50, &H4E, &H47}, File.ReadAllBytes(png).Take(4).ToArray)
        Assert.AreEqual(New Byte() {&HFF, &HD8}, File.ReadAllBytes(jpg).Take(2).ToArray)
        Using img As New Bitmap(png)
            ' Bars are drawn: the picture holds more than background and text colours.
            Dim colours As New HashSet(Of Integer)
            For x As Integer = 0 To img.Width - 1 Step 4
                For y As Integer = 0 To img.Height - 1 Step 4
                    colours.Add(img.GetPixel(x, y).ToArgb)
                Next
            Next
            Assert.Greater(colours.Count, 4)
        End Using
    End Sub

    ''' <summary>Runs the action and accepts the file dialog it opens.</summary>
    Private Shared Sub AcceptDialog(ByVal action As Action)
        Dim before As Form() = Application.OpenForms.Cast(Of Form).ToArray
        Dim tm As New Timer With {.Interval = 300}
        AddHandler tm.Tick, Sub()
                                Dim dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) Not before.Contains(o))
                                If dlg Is Nothing Then Exit Sub
                                tm.Stop()
                                Controls(Of Button)(dlg).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                            End Sub
        tm.Start()
        action()
        tm.Dispose()
    End Sub

    ' A region dragged over the bars of Dan, Eve and Fay selects those rows in both
    ' source editors.
    <Test>
    Public Sub ChartRegionHighlightsTheSourceRows()
        FolderMenu("&Chart...", left, right)
        Dim f As DatasetChartForm = Newest(Of DatasetChartForm)()
        Dim chart As C1Chart = CType(Member(f, "Chart"), C1Chart)
        chart.Refresh()
        Dim p1 As Point = Pixel(chart, 2.5, 0.5), p2 As Point = Pixel(chart, 5.5, 6.5)
        Raise(chart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p1.X, p1.Y, 0))
        Raise(chart, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p2.X, p2.Y, 0))
        Assert.AreEqual(1, chart.ChartArea.PlotArea.AlarmZones.Count)
        MenuItem(chart.ContextMenu, "Highlight Source Rows").PerformClick()
        Application.DoEvents()
        Dim grids As List(Of C1TrueDBGrid) = Hosted(Of SqlCommandControl)().Select(Function(c) CType(Member(c, "ResultsDataGrid"), C1TrueDBGrid)).ToList
        Assert.AreEqual(2, grids.Count)
        Dim selected As String = String.Join(" ", grids.OrderBy(Function(g) -g.RowCount).Select(Function(g) String.Join(",", g.SelectedRows.Cast(Of Integer).OrderBy(Function(i) i))))
        Assert.AreEqual("3,4,5 0,1,2", selected)
    End Sub

    ''' <summary>The chart's pixel for a data point, found through the chart's own mapping.</summary>
    Private Shared Function Pixel(ByVal chart As C1Chart, ByVal x As Double, ByVal y As Double) As Point
        Dim px, py As Integer, dx, dy As Double
        For px = 0 To chart.Width - 1
            If chart.ChartGroups(0).CoordToDataCoord(px, chart.Height \ 2, dx, dy) AndAlso dx >= x Then Exit For
        Next
        For py = chart.Height - 1 To 0 Step -1
            If chart.ChartGroups(0).CoordToDataCoord(chart.Width \ 2, py, dx, dy) AndAlso dy >= y Then Exit For
        Next
        Return New Point(px, py)
    End Function

    ' A region on a category axis with nulls: slot 0 is NULL, the other labels are sorted, and
    ' the rule keeps the rows of the categories and values inside the region.
    <Test>
    Public Sub ChartRegionRuleOnCategoriesWithNulls()
        Dim dsc As New DatasetChartRepositoryObject(rep)
        Dim s As DataSeries = dsc.AddDataSeries(New RepositoryObjectHandle(left))
        s.XColumn.ColumnName = "CITY"
        s.YColumn.ColumnName = "ID"
        Dim chart As New C1Chart
        dsc.Render(chart)
        Assert.AreEqual(4, chart.ChartArea.AxisX.ValueLabels.Count)
        Dim az As AlarmZone = chart.ChartArea.PlotArea.AlarmZones.AddNewZone
        az.LowerExtent = 0 : az.UpperExtent = 10
        az.NearExtent = -0.5 : az.FarExtent = 0.5
        Assert.AreEqual("Dan,Eve", Sorted(dsc.BuildRule(chart, az, s).DataView(left.Result).ToTable, "NAME"))
        az.NearExtent = 0.6 : az.FarExtent = 2.2
        Assert.AreEqual("Ann,Bob,Fay,Gus", Sorted(dsc.BuildRule(chart, az, s).DataView(left.Result).ToTable, "NAME"))
        az.LowerExtent = 1.5 : az.UpperExtent = 2.5
        Assert.AreEqual("Bob", Sorted(dsc.BuildRule(chart, az, s).DataView(left.Result).ToTable, "NAME"))
        ' As a pie, every row is a slice, the null category among them.
        dsc.ChartType = ChartType.Pie
        Dim pie As New C1Chart
        dsc.Render(pie)
        Assert.AreEqual(left.Result.Rows.Count, pie.ChartGroups(0).ChartData.SeriesList.Count)
    End Sub

#End Region

#Region " Comparisons "

    ' Tools > Compare data; sources are dropped on the form, the conditions guessed from
    ' the common columns, and one removed through the list's menu.
    <Test>
    Public Sub ComparisonConditionsAreGuessedAndEdited()
        Click(main, "ToolsDataSetCompareMenuItem")
        Dim f As DatasetComparisonForm = Newest(Of DatasetComparisonForm)()
        Drop(Member(f, "SourceLeftDescTextBox"), left)
        Drop(Member(f, "SourceRightDescTextBox"), right)
        Click(f, "WizzardToolStripButton")
        Dim list As ListView = CType(Member(f, "ComparisonListView"), ListView)
        Assert.AreEqual("ID = ID,NAME = NAME,CITY = CITY,AMOUNT = AMOUNT", String.Join(",", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
        list.Items(3).Selected = True
        MenuItem(list.ContextMenu, "Delete").PerformClick()
        Assert.AreEqual("ID = ID,NAME = NAME,CITY = CITY", String.Join(",", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
    End Sub

    ' Execute matches the rows on all four columns (Eve's amount differs), stores the
    ' comparison with its four result sets and shows their sizes.
    <Test>
    Public Sub ComparisonRunStoresFourResultSets()
        FolderMenu("C&ompare...", left, right)
        ClickLink(Member(Newest(Of ComparisonWizardForm)(), "DiffTwoExistingLinkLabel"))
        Dim f As DatasetComparisonForm = Newest(Of DatasetComparisonForm)()
        Dim before As DatasetComparison = CType(Member(f, "_comp"), DatasetComparison)
        Click(f, "ExecuteToolStripButton")
        Pump(Function() Member(f, "_comp") IsNot before)
        Dim done As DatasetComparison = CType(rep.GetObject(before.Identifier), DatasetComparison)
        Assert.AreEqual({4, 3, 3, 3}, done.Progress.ResultCount)
        Dim ids As New List(Of String)
        For Each s As DatasetComparison.ResultSet In [Enum].GetValues(GetType(DatasetComparison.ResultSet))
            ids.Add(Values(CType(rep.GetObject(done.ResultHandle(s)), IRepositoryObjectResult).Result, "ID"))
        Next
        Assert.AreEqual({"1,2,3,5", "4,6,7", "4,6,7", "5,8,9"}, ids.ToArray)
    End Sub

    ' Compare... on two results opens a comparison of the first with the second on
    ' their common columns.
    <Test>
    Public Sub ComparisonWizardComparesTwoResults()
        FolderMenu("C&ompare...", left, right)
        Dim w As ComparisonWizardForm = Newest(Of ComparisonWizardForm)()
        Assert.IsTrue(CType(Member(w, "DiffTwoExistingPanel"), Control).Enabled)
        ClickLink(Member(w, "DiffTwoExistingLinkLabel"))
        Assert.IsTrue(w.IsDisposed)
        Dim f As DatasetComparisonForm = Newest(Of DatasetComparisonForm)()
        Dim dc As DatasetComparison = CType(Member(f, "_comp"), DatasetComparison)
        Assert.AreEqual(left.Identifier, dc.SourceLeft.Identifier)
        Assert.AreEqual(right.Identifier, dc.SourceRight.Identifier)
        Assert.AreEqual(4, dc.Comparisons.Count)
    End Sub

    ' The wizard's other choice runs the command again and compares the old result with the new.
    <Test>
    Public Sub ComparisonWizardReExecutesACommand()
        FolderMenu("C&ompare...", left)
        Dim w As ComparisonWizardForm = Newest(Of ComparisonWizardForm)()
        Assert.IsFalse(CType(Member(w, "DiffTwoExistingPanel"), Control).Enabled)
        ClickLink(Member(w, "ReExecuteCmdLinkLabel"))
        Pump(Function() w.IsDisposed)
        Dim dc As DatasetComparison = CType(Member(Newest(Of DatasetComparisonForm)(), "_comp"), DatasetComparison)
        Assert.AreEqual(left.Identifier, dc.SourceLeft.Identifier)
        Dim rerun As DataSourceTextCommand = CType(rep.GetObject(dc.SourceRight), DataSourceTextCommand)
        Assert.AreNotEqual(left.Identifier, rerun.Identifier)
        Assert.AreEqual(left.CommandText, rerun.CommandText)
        Assert.AreEqual(Values(left.Result, "NAME"), Values(rerun.Result, "NAME"))
    End Sub

    ' A result set opens in its grid; its Open Comparison button reopens the comparison.
    <Test>
    Public Sub ComparisonResultSetShowsItsRows()
        Dim dc As New DatasetComparison(rep)
        DatasetDiffFactory.CreateMappings(dc, left, right)
        dc.SourceLeft = New RepositoryObjectHandle(left)
        dc.SourceRight = New RepositoryObjectHandle(right)
        dc.Execute()
        EditorFormFactory.OpenDefaultEditor(dc.ResultObject(DatasetComparison.ResultSet.Right))
        Dim view As ComparisonResultUserControl = Hosted(Of ComparisonResultUserControl)().First
        Dim g As C1TrueDBGrid = CType(Member(view, "Grid"), C1TrueDBGrid)
        Assert.AreEqual({"5", "8", "9"}, Enumerable.Range(0, g.RowCount).Select(Function(r) g(r, "ID").ToString).ToArray)
        Click(view, "DiffToolStripButton")
        Assert.AreEqual(dc.Identifier, CType(Member(Newest(Of DatasetComparisonForm)(), "_origComp"), DatasetComparison).Identifier)
    End Sub

    ''' <summary>A stored data set of one key column K (Nothing for a null) and the row number N.</summary>
    Private Function Keys(ByVal ParamArray k As Object()) As AnonimousDataset
        Dim dt As New DataTable
        dt.Columns.Add("K", GetType(String))
        dt.Columns.Add("N", GetType(Integer))
        For i As Integer = 0 To k.Length - 1
            dt.Rows.Add(If(k(i), DBNull.Value), i)
        Next
        Dim ds As New AnonimousDataset(dt)
        ds.Repository = rep
        ds.Persist()
        Return ds
    End Function

    Private Function Compared(ByVal a As RepositoryObject, ByVal b As RepositoryObject, ByVal ignoreDuplicates As Boolean, ByVal c As DataRowComparison) As DatasetComparison
        Dim dc As New DatasetComparison(rep)
        dc.SourceLeft = New RepositoryObjectHandle(a)
        dc.SourceRight = New RepositoryObjectHandle(b)
        dc.Comparisons.Add(c)
        dc.IgnoreDuplicates = ignoreDuplicates
        dc.Execute()
        Return dc
    End Function

    Private Shared Function SetKeys(ByVal dc As DatasetComparison) As String()
        Return [Enum].GetValues(GetType(DatasetComparison.ResultSet)).Cast(Of DatasetComparison.ResultSet) _
            .Select(Function(s) Sorted(dc.BuildResultSet(s), "K")).ToArray
    End Function

    ' Without folding duplicates rows pair one to one (a null key matches a null key), and a
    ' surplus duplicate is left over on its side.
    <Test>
    Public Sub ComparisonPairsDuplicatesOneToOne()
        Dim dc As DatasetComparison = Compared(Keys("1", "1", "2", Nothing), Keys(Nothing, "3", "2", "1", "2"), False, New DataRowComparison("K", "K"))
        Assert.AreEqual({1, 3, 3, 2}, dc.Progress.ResultCount)
        Assert.AreEqual({"1", ",1,2", ",1,2", "2,3"}, SetKeys(dc))
    End Sub

    ' Ignore Duplicates matches whole runs of equal keys; each matched row then stands for the
    ' first row of its run.
    <Test>
    Public Sub ComparisonIgnoringDuplicatesMatchesRuns()
        Dim a As AnonimousDataset = Keys("1", "1", "2", Nothing)
        Dim dc As DatasetComparison = Compared(a, Keys(Nothing, "3", "2", "1", "2"), True, New DataRowComparison("K", "K"))
        Assert.AreEqual({0, 4, 4, 1}, dc.Progress.ResultCount)
        Assert.AreEqual({"", ",1,1,2", ",1,2,2", "3"}, SetKeys(dc))
        Assert.AreEqual({0, 0, 2, 3}, dc.ResultLeftInner)
        Assert.AreEqual({0, 2, 3, 2}, dc.ResultRightInner)
        ' Run again on another right side, the pairs follow the new run.
        dc.SourceRight = New RepositoryObjectHandle(Keys("2"))
        dc.Execute()
        Assert.AreEqual({2}, dc.ResultLeftInner)
    End Sub

    ' Each side's value goes through its mapping function before matching; a condition on a
    ' missing column stops the run and says which column.
    <Test>
    Public Sub ComparisonMapsValuesAndRejectsMissingColumns()
        Dim a As AnonimousDataset = Keys("paris", "rome", "oslo"), b As AnonimousDataset = Keys("ROME ", "PARIS")
        Dim c As New DataRowComparison With {.Left = New DataRowToUpperItemMapping("K"), .Right = New DataRowTrimItemMapping("K")}
        Assert.AreEqual({1, 2, 2, 0}, Compared(a, b, False, c).Progress.ResultCount)
        Dim missing As New DataRowComparison("K", "CITY")
        Assert.Throws(Of ArgumentException)(Sub() Compared(a, b, False, missing))
        Assert.AreEqual("The input set does not contain a column called CITY", missing.Right.LastError)
    End Sub

    ' A large result set that was not asked for is stored without its rows, which are rebuilt
    ' from the sources when the set is opened.
    <Test>
    Public Sub ComparisonRebuildsLargeResultSetsWhenRead()
        Dim many As AnonimousDataset = Keys(Enumerable.Range(0, 1200).Select(Function(i) CObj(i.ToString)).ToArray)
        Dim dc As DatasetComparison = Compared(many, Keys("7"), False, New DataRowComparison("K", "K"))
        rep.ClearCache()
        Dim stored As DatasetComparisonResultSetRepositoryObject = CType(rep.GetObject(dc.ResultHandle(DatasetComparison.ResultSet.Left)), DatasetComparisonResultSetRepositoryObject)
        Assert.AreEqual(1199, stored.Rows)
        Assert.AreEqual(1199, stored.Result.Rows.Count)
        Assert.IsFalse(Values(stored.Result, "K").Split(","c).Contains("7"))
    End Sub

    ' Two lists of values are matched on their values, not on their counts.
    <Test>
    Public Sub ComparisonOfAggregatesLeavesOutTheCount()
        Dim a As New DataSourceAggregate(src, Column("PEOPLE_A", "CITY")), b As New DataSourceAggregate(src, Column("PEOPLE_B", "CITY"))
        a.Execute()
        b.Execute()
        Dim dc As New DatasetComparison(rep)
        DatasetDiffFactory.CreateMappings(dc, a, b)
        Assert.AreEqual("CITY", String.Join(",", dc.Comparisons.Cast(Of DataRowComparison).Select(Function(c) c.Left.Description)))
    End Sub

#End Region

#Region " Merge "

    ' Merge... offers the columns common to both results (asked for again, still one
    ' mapping row per source); Generate with the execute date opens the merged rows, and OK
    ' stores them.
    <Test>
    Public Sub MergeStoresTheRowsOfBothResults()
        FolderMenu("&Merge...", left, right)
        Dim uc As DatasetMergeUserControl = Hosted(Of DatasetMergeUserControl)().First
        ClickLink(Member(uc, "AddCommonColumnsLinkLabel"))
        Assert.AreEqual(2, CType(Member(uc, "_merge"), DatasetMergeUserControl.RepositoryResultDataTableMerger).ColumnMapping.Rows.Count)
        CType(Member(uc, "AddExecuteDateCheckBox"), CheckBox).Checked = True
        Click(uc, "GenerateButton")
        Dim editor As UserControlHostOKCancelForm = Newest(Of UserControlHostOKCancelForm)()
        Assert.AreEqual("New Merge Set", editor.Text)
        Click(editor, "FormOKButton")
        rep.ClearCache()
        Dim merged As DataTable = Stored(Of AnonimousDataset)().Last(Function(d) d.Description = "New Merge Set").Result
        Assert.AreEqual("ID,NAME,CITY,AMOUNT,created_date", String.Join(",", merged.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Assert.AreEqual("1,2,3,4,5,6,7,4,5,6,7,8,9", Values(merged, "ID"))
        Assert.AreEqual(13, merged.Select("created_date IS NOT NULL").Length)
    End Sub

    ' Typing a name for the fourth output column, key by key, renames that column alone.
    <Test>
    Public Sub MergeColumnNameRenamesTheCurrentColumn()
        FolderMenu("&Merge...", left, right)
        Dim uc As DatasetMergeUserControl = Hosted(Of DatasetMergeUserControl)().First
        CType(Member(uc, "ColumnsGrid"), C1TrueDBGrid).Col = 3
        ' A name another column holds is refused, by the output column and its mapping alike.
        CType(Member(uc, "ColumnNameTextBox"), TextBox).Text = "ID"
        Dim merge As DatasetMergeUserControl.RepositoryResultDataTableMerger = CType(Member(uc, "_merge"), DatasetMergeUserControl.RepositoryResultDataTableMerger)
        Assert.AreEqual("AMOUNT AMOUNT", merge.Column(3).Name & " " & merge.ColumnMapping.Columns(3).ColumnName)
        For i As Integer = 1 To "B_AMOUNT".Length
            CType(Member(uc, "ColumnNameTextBox"), TextBox).Text = "B_AMOUNT".Substring(0, i)
        Next
        Click(uc, "GenerateButton")
        Click(Newest(Of UserControlHostOKCancelForm)(), "FormOKButton")
        rep.ClearCache()
        Dim merged As DataTable = Stored(Of AnonimousDataset)().Last(Function(d) d.Description = "New Merge Set").Result
        Assert.AreEqual("ID,NAME,CITY,B_AMOUNT", String.Join(",", merged.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
    End Sub

    ' An output column takes, from each source, the column its mapping names: a source mapped to
    ' nothing gives nulls, and a value that doesn't fit the column's type is left out.
    <Test>
    Public Sub MergeMapsColumnsPerSource()
        Dim m As New DatasetMergeUserControl.RepositoryResultDataTableMerger(rep.GetObjects(HandlesOf(left, right)))
        m.AddOutputColumn(New DatasetMergeUserControl.RepositoryResultDataTableMerger.OutputColumn With {.Name = "WHO", .Type = GetType(String)})
        m.AddOutputColumn(New DatasetMergeUserControl.RepositoryResultDataTableMerger.OutputColumn With {.Name = "NUM", .Type = GetType(Integer)})
        m.ColumnMapping.Rows(0)("WHO") = "NAME"
        m.ColumnMapping.Rows(0)("NUM") = "AMOUNT"
        m.ColumnMapping.Rows(1)("NUM") = "NAME"
        ' A second output column of a name already taken is refused and leaves the mapping whole.
        Assert.Throws(Of DuplicateNameException)(Sub() m.AddOutputColumn(New DatasetMergeUserControl.RepositoryResultDataTableMerger.OutputColumn With {.Name = "WHO", .Type = GetType(String)}))
        Dim r As DataTable = m.Merge
        Assert.AreEqual("Ann,Bob,Cid,Dan,Eve,Fay,Gus,,,,,,", Values(r, "WHO"))
        Assert.AreEqual("10,20,30,40,50,60,70,,,,,,", Values(r, "NUM"))
        Assert.AreEqual(GetType(Integer), r.Columns("NUM").DataType)
    End Sub

#End Region

#Region " Lists of values, aggregates and the profile wizard "

    ''' <summary>The aggregate shown in the newest list-of-values window, once its run is stored.</summary>
    Private Function RunAggregate() As DataSourceAggregate
        Dim lov As LOVUserControl = Hosted(Of LOVUserControl)().First
        Pump(Function() Member(lov, "_persistedAgg") IsNot Nothing)
        rep.ClearCache()
        Return CType(rep.GetObject(CType(Member(lov, "_persistedAgg"), RepositoryObject).Identifier), DataSourceAggregate)
    End Function

    ' List of Values on a column runs at once and stores each value with its count,
    ' nulls included.
    <Test>
    Public Sub ListOfValuesCountsEachValue()
        BrowserMenu(Column("PEOPLE_A", "CITY"), "&List of Values")
        Dim agg As DataSourceAggregate = RunAggregate()
        Assert.AreEqual("CITY List of Values", agg.Description)
        Assert.IsNull(agg.ErrorText)
        Assert.AreEqual("NULL=2,Oslo=1,Paris=3,Rome=1", Counts(agg.Result))
    End Sub

    ' In the aggregate editor, values that occur more than once, grouped on the trimmed
    ' column (Firebird's own trim), run with Execute; the option clicked keeps the focus, and the
    ' editor then shows the new rows.
    <Test>
    Public Sub AggregateEditorRunsTheChosenGrouping()
        BrowserMenu(Column("PEOPLE_A", "CITY"), "&Aggregates...")
        Dim lov As LOVUserControl = Hosted(Of LOVUserControl)().First
        Dim dup As RadioButton = CType(Member(lov, "CardinalityDuplicateRadioButton"), RadioButton)
        dup.Focus()
        dup.PerformClick()
        CType(Member(lov, "TupleListView"), ListView).Items(0).Selected = True
        Click(lov, "TupleTrimWhitespaceMenuItem")
        Click(lov, "ExecuteToolStripButton")
        Dim agg As DataSourceAggregate = RunAggregate()
        Assert.IsNull(agg.ErrorText)
        Assert.AreEqual("CITY_Trim", agg.Result.Columns(0).ColumnName)
        Assert.AreEqual("NULL=2,Paris=3", Counts(agg.Result))
        Assert.AreEqual(2, CType(Member(lov, "AggregateResultGrid"), C1TrueDBGrid).RowCount)
        StringAssert.StartsWith("2/2 Rows", CType(Member(lov, "RowCountTextBox"), TextBox).Text)
    End Sub

    ' Patterns counts the shapes of the values: capitals, small letters and digits.
    <Test>
    Public Sub PatternsCountTheShapesOfValues()
        BrowserMenu(Column("PEOPLE_A", "CITY"), "&Patterns")
        Dim agg As DataSourceAggregate = RunAggregate()
        Assert.AreEqual("Aaaa=2,Aaaaa=3,NULL=2", Counts(agg.Result))
    End Sub

    ' Drilldown on the selected values (a null among them) opens and stores the rows
    ' that carry them.
    <Test>
    Public Sub DrilldownFetchesTheRowsOfTheSelectedValues()
        Dim agg As New DataSourceAggregate(src, Column("PEOPLE_A", "CITY"))
        agg.Repository = rep
        agg.Execute()
        agg.Persist()
        EditorFormFactory.OpenDefaultEditor(agg)
        Dim lov As LOVUserControl = Hosted(Of LOVUserControl)().First
        Dim g As C1TrueDBGrid = CType(Member(lov, "AggregateResultGrid"), C1TrueDBGrid)
        For r As Integer = 0 To g.RowCount - 1
            If g(r, 0) Is DBNull.Value OrElse g(r, 0).ToString = "Paris" Then g.SelectedRows.Add(r)
        Next
        Dim before As Integer = Stored(Of DataSourceAggregateDrilldown)().Count
        Click(lov, "AggregateResultDrilldownMenuItem")
        Pump(Function() Stored(Of DataSourceAggregateDrilldown)().Count > before)
        Dim drill As DataSourceAggregateDrilldown = Stored(Of DataSourceAggregateDrilldown)().Last
        Assert.AreEqual("Drill into CITY List of Values", drill.Description)
        Assert.AreEqual("Ann,Bob,Dan,Eve,Gus", Sorted(drill.DrilldownResult, "NAME"))
        Assert.AreEqual(2, drill.AggregateResult.Rows.Count)
    End Sub

    ' The profile wizard, from a table's menu, runs the queued actions on a column into
    ' a new folder and reports them.
    <Test>
    Public Sub ProfileWizardRunsQueuedActions()
        BrowserMenu(Table("PEOPLE_A"), "&Profile Wizard...")
        Dim w As DataSourceProfileWizardForm = Newest(Of DataSourceProfileWizardForm)()
        CType(Member(w, "ColumnsListView"), ListView).Items.Cast(Of ListViewItem).First(Function(i) i.Text = "CITY").Selected = True
        ClickLink(Member(w, "LOVLinkLabel"))
        ClickLink(Member(w, "LOVDuplicatesLinkLabel"))
        ClickLink(Member(w, "SQlNullLinkLabel"))
        Assert.AreEqual(3, CType(Member(w, "ActionsListView"), ListView).Items.Count)
        Click(w, "GoButton")
        Assert.IsTrue(w.IsDisposed)
        Dim folder As RepositoryFolder = Stored(Of RepositoryFolder)().Last(Function(f) f.Description = "PEOPLE_A Profile")
        Assert.AreEqual({"PEOPLE_A.CITY Duplicate Values", "PEOPLE_A.CITY List of Values", "PEOPLE_A.CITY Null values"}, folder.Items.Cast(Of RepositoryObjectHandle).Select(Function(h) rep.GetObject(h).Description).ToArray)
        Dim report As AnnotationsUserControl = Hosted(Of AnnotationsUserControl)().First
        Dim text As String = CType(Member(report, "RichTextBox"), RichTextBox).Text
        StringAssert.Contains("Unique values:" & vbTab & "4", text)
        StringAssert.Contains("NULL rows:" & vbTab & "2", text)
        report.ParentForm.Dispose()
    End Sub

    ' The wizard's Cancel closes it without running anything.
    <Test>
    Public Sub ProfileWizardCancelCloses()
        BrowserMenu(Table("PEOPLE_A"), "&Profile Wizard...")
        Dim w As DataSourceProfileWizardForm = Newest(Of DataSourceProfileWizardForm)()
        Click(w, "FormCancelButton")
        Assert.IsTrue(w.IsDisposed)
    End Sub

    ' The count bounds of an aggregate are HAVING conditions, both exclusive.
    <Test>
    Public Sub AggregateBoundsFilterGroupsByCount()
        Dim agg As New DataSourceAggregate(src, Column("PEOPLE_A", "CITY"))
        agg.CardinalityGreaterThan = 1
        agg.CardinalityLessThan = 3
        agg.Execute()
        Assert.AreEqual("NULL=2", Counts(agg.Result))
        agg.CardinalityLessThan = 0
        agg.Execute()
        Assert.AreEqual("NULL=2,Paris=3", Counts(agg.Result))
    End Sub

    ' Without Count(*) only the groupings come back, each named after its column and function.
    <Test>
    Public Sub AggregateNamesGroupingsWithoutCount()
        Dim agg As New DataSourceAggregate(src, Column("PEOPLE_A", "CITY"))
        agg.Groupings.Add(New StringToUpperSqlExpression(New SqlMetaDataExpression(Column("PEOPLE_A", "NAME"))))
        agg.PerformCountTuple = False
        agg.Execute()
        Assert.AreEqual("CITY,NAME_ToUpper", String.Join(",", agg.Result.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Assert.AreEqual("Upper(PEOPLE_A.NAME)", agg.Result.Columns(1).Caption)
        Assert.AreEqual(7, agg.Result.Rows.Count)
    End Sub

    ' An aggregate comes back from the repository with its groupings, bounds and result.
    <Test>
    Public Sub AggregateIsStoredWithItsGroupings()
        Dim agg As New DataSourceAggregate(src, Column("PEOPLE_A", "CITY"))
        agg.Repository = rep
        agg.Groupings(0) = New AsciiPatternSqlExpression(CType(agg.Groupings(0), SqlMetaDataExpression))
        agg.CardinalityGreaterThan = 2
        agg.Execute()
        agg.Persist()
        rep.ClearCache()
        Dim back As DataSourceAggregate = CType(rep.GetObject(agg.Identifier), DataSourceAggregate)
        Assert.IsInstanceOf(Of AsciiPatternSqlExpression)(back.Groupings(0))
        Assert.AreEqual(2, back.CardinalityGreaterThan)
        Assert.AreEqual("Aaaaa=3", Counts(back.Result))
        back.Execute()
        Assert.AreEqual("Aaaaa=3", Counts(back.Result))
    End Sub

#End Region

#Region " Storage "

    ' A result written through the compressing stream reads back equal, nulls included.
    <Test>
    Public Sub StoredResultReadsBackThroughCompression()
        Dim res As CompactDataSetRepositoryObject = CType(left.ResultContainer, CompactDataSetRepositoryObject)
        Dim ms As New MemoryStream
        Dim stat As SerializationHelper.SerializationStatistics = SerializationHelper.Serialize(res, Repository.Serializer, ms, New CompressionFactory, Nothing)
        Assert.AreEqual(SerializationHelper.SerializationMethod.XMLCompactDataSet, stat.SerializationMethod)
        Assert.AreEqual(ms.ToArray.Length, stat.SizeCompressed)
        Assert.Less(stat.SizeCompressed, stat.SizeUncompressed)
        Dim back As CompactDataSetRepositoryObject = CType(SerializationHelper.Deserialize(Repository.Serializer, New MemoryStream(ms.ToArray), New CompressionFactory, Nothing, stat.SerializationMethod), CompactDataSetRepositoryObject)
        Assert.AreEqual(res.Identifier, back.Identifier)
        Dim a As DataTable = res.DataSet.Tables(0), b As DataTable = back.DataSet.Tables(0)
        For Each c As DataColumn In a.Columns
            Assert.AreEqual(Values(a, c.ColumnName), Values(b, c.ColumnName))
            Assert.AreEqual(c.DataType, b.Columns(c.ColumnName).DataType)
        Next
        Assert.AreEqual(2, b.Select("CITY IS NULL").Length)
    End Sub

#End Region

End Class
