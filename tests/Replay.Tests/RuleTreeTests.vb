Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Segmentation models, rule editors and rule filters, over the stored
''' result of "select * from SALES" run against a Firebird Embedded data source.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RuleTreeTests

    ''' <summary>
    ''' Temporary repository that holds the Firebird data source and the stored SALES result.
    ''' Cleanup disposes it after the last test.
    ''' </summary>
    Private t As TestRepository
    Private main As MainForm
    ''' <summary>
    ''' Forms that were open right after the program started. CloseForms closes every other form
    ''' after each test.
    ''' </summary>
    Private startForms As List(Of Form)
    ''' <summary>
    ''' rep, ds and cmd are reassigned at the end of MakeSalesResult to the objects the running
    ''' program's default repository loads, so tests act on the same instances the user interface
    ''' shows.
    ''' </summary>
    Private rep As Repository
    Private ds As FirebirdEmbeddedDataSource
    Private cmd As DataSourceTextCommand

    ' ID, REGION, PRODUCT, AMOUNT: 4 regions plus a null, and nulls in PRODUCT and AMOUNT.
    Private Shared ReadOnly Rows As Object(,) = {
        {1, "North", "Apple", 10}, {2, "North", "Pear", 20}, {3, "South", "Apple", 30},
        {4, "South", "Plum", 40}, {5, "East", "Pear", 50}, {6, "East", "Apple", 60},
        {7, "West", "Plum", 70}, {8, Nothing, "Apple", 80}, {9, "North", Nothing, Nothing},
        {10, "South", "Pear", 100}}

    <OneTimeSetUp>
    Public Sub MakeSalesResult()
        t = New TestRepository
        ds = New FirebirdEmbeddedDataSource(Path.Combine(t.Folder, "sales.fdb"))
        ds.Description = "Sales DB"
        ' Creates the embedded database file with a 4096-byte page size and forced writes. The
        ' final True overwrites any file already at that path, so a rerun starts from an empty
        ' database.
        FbConnection.CreateDatabase(ds.ConnectionString(Nothing), 4096, True, True)
        Using cn As New FbConnection(ds.ConnectionString(Nothing))
            cn.Open()
            Using c As New FbCommand("CREATE TABLE SALES (ID INTEGER, REGION VARCHAR(10), PRODUCT VARCHAR(10), AMOUNT INTEGER)", cn)
                c.ExecuteNonQuery()
            End Using
            ' One INSERT per row of Rows. GetUpperBound(0) is 9, which gives the ten rows with IDs
            ' 1 to 10.
            For i As Integer = 0 To Rows.GetUpperBound(0)
                Using c As New FbCommand("INSERT INTO SALES VALUES (@a, @b, @c, @d)", cn)
                    For j As Integer = 0 To 3
                        ' Indexing the string "abcd" with j gives the parameter names @a to @d. A
                        ' Nothing cell is sent as DBNull.Value, so it is stored as SQL NULL: the
                        ' region of row 8, and the product and amount of row 9.
                        c.Parameters.AddWithValue("@" & "abcd"(j), If(Rows(i, j), DBNull.Value))
                    Next
                    c.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The data source has to belong to the repository before Persist so that it is stored
        ' there and the command can refer to it.
        ds.Repository = t.Repository
        ds.Persist()
        cmd = New DataSourceTextCommand(ds, "select * from SALES order by ID")
        cmd.Repository = t.Repository
        ' Execute runs before Persist, so the stored command carries its ten result rows. Sales
        ' reads that stored result instead of querying the database again.
        cmd.Execute()
        cmd.Persist()
        UserFavoritesFolder.Folder(t.Repository).Persist()
        ' The program opens the repository from its file, so it starts only after the data source,
        ' the command and the folder are persisted.
        StartProgram(t.FileName)
        rep = Repository.DefaultRepository
        ' Identifiers are kept in storage, so the two objects can be looked up again in the
        ' program's default repository and replace the instances built here.
        ds = CType(rep.GetObject(ds.Identifier), FirebirdEmbeddedDataSource)
        cmd = CType(rep.GetObject(cmd.Identifier), DataSourceTextCommand)
    End Sub

    <OneTimeTearDown>
    Public Sub Cleanup()
        ' main is still Nothing if setup failed before StartProgram, hence the check.
        If main IsNot Nothing Then main.Close()
        ApplicationInfo.MainMDIWindow = Nothing
        t.Dispose()
    End Sub

    <TearDown>
    Public Sub CloseForms()
        ' Compares against the snapshot taken at startup, so only windows opened during the test
        ' are closed. ToList copies the list first because closing a form changes
        ' Application.OpenForms while it is being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Except(startForms).ToList()
            Dim x As RuleTreeExplorerSplineForm = TryCast(f, RuleTreeExplorerSplineForm)
            ' An explorer with changes prompts to save when closed, as
            ' ModelStaysOpenWhenItsSaveFails shows. Clearing HasChanges keeps that prompt from
            ' blocking the teardown.
            If x IsNot Nothing Then x.HasChanges = False
            f.Close()
        Next
        ' Processes the pending closes before the next test looks for open forms.
        Application.DoEvents()
    End Sub

#Region "Helpers"

    ''' <summary>Starts the main window on the repository file, as "Replay.exe file" does.</summary>
    Private Sub StartProgram(ByVal file As String)
        main = TestProgram.StartProgram(file)
        ' Taken right after start, so windows the program opens by itself, such as Recent
        ' Analysis, survive every CloseForms.
        startForms = Application.OpenForms.Cast(Of Form)().ToList()
    End Sub

    ''' <summary>
    ''' Invokes a non-public instance method by name through reflection, which lets tests reach menu
    ''' builders the forms keep private. GetMethod returns Nothing for an unknown name, so a
    ''' mistyped name fails with NullReferenceException. An overloaded name throws
    ''' AmbiguousMatchException.
    ''' </summary>
    Private Shared Function [Call](ByVal target As Object, ByVal method As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' The stored SALES result. Every in-memory rule count in these tests runs over this table.
    ''' </summary>
    Private ReadOnly Property Sales As DataTable
        Get
            Return cmd.Result
        End Get
    End Property

    ''' <summary>
    ''' Depth-first search over every control below root, with root itself left out. A parent is
    ''' listed before its descendants, so index 0 is the first match in control order.
    ''' </summary>
    Private Shared Function All(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then l.Add(CType(c, T))
            l.AddRange(All(Of T)(c))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Controls.Find with True searches all descendants. Taking element 0 throws
    ''' IndexOutOfRangeException when no control has that name, so a renamed control fails the test
    ''' at the lookup.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal root As Control, ByVal name As String) As T
        Return CType(root.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function Tool(ByVal root As Control, ByVal name As String) As ToolStripItem
        ' Items(name) gives Nothing when a strip lacks the item, so the first non-Nothing result
        ' across all strips under root is used. First throws when none of them has it.
        Return All(Of ToolStrip)(root).Select(Function(s) s.Items(name)).First(Function(i) i IsNot Nothing)
    End Function

    Private Shared Function Opened(Of T As Control)() As T
        ' A form shown by the preceding click may not be registered yet, so pending messages are
        ' processed first.
        Application.DoEvents()
        ' Application.OpenForms lists forms in opening order. Reversing it searches the newest
        ' window first, so an explorer opened by an earlier step is reached only when newer forms
        ' hold no T.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse()
            ' CObj is needed because VB will not convert a Form directly to the type parameter T.
            If TypeOf f Is T Then Return CType(CObj(f), T)
            Dim l As List(Of T) = All(Of T)(f)
            If l.Count > 0 Then Return l(0)
        Next
        ' When no open form is or holds a T, callers get Nothing and fail at their first member
        ' access.
        Return Nothing
    End Function

    ''' <summary>The rule card whose description box reads desc.</summary>
    Private Shared Function Card(ByVal root As Control, ByVal desc As String) As RuleTreeStatisticsSummaryUserControl
        ' Returns the first card in control order whose DescTextBox text equals desc exactly, and
        ' throws when there is none.
        Return All(Of RuleTreeStatisticsSummaryUserControl)(root).First(Function(c) Ctl(Of TextBox)(c, "DescTextBox").Text = desc)
    End Function

    ''' <summary>Clicks an item of a rule card's menu, or of its Edit submenu.</summary>
    Private Shared Sub Menu(ByVal card As Control, ByVal item As String)
        ' Card menus hang on the AggPanel's ContextMenuStrip, so the items are clicked there
        ' without showing the menu.
        Dim items As ToolStripItemCollection = Ctl(Of Panel)(card, "AggPanel").ContextMenuStrip.Items
        Dim edit As ToolStripMenuItem = CType(items("EditToolStripMenuItem"), ToolStripMenuItem)
        ' If(a, b) uses the top-level item when the collection has one, and otherwise the Edit
        ' submenu's item of that name. Call lets VB accept a method call on an expression as a
        ' statement.
        Call If(items(item), edit.DropDownItems(item)).PerformClick()
        ' Lets windows opened by the click appear before the caller searches for them with Opened.
        Application.DoEvents()
    End Sub

    ''' <summary>The explorer a folder's Segment... item opens for the SALES result.</summary>
    Private Function Segment() As RuleTreeExplorerSplineForm
        ' Builds the explorer directly on a handle to cmd. The path through the folder's menu is
        ' covered by SegmentOpensExplorerOverStoredResult.
        Dim f As New RuleTreeExplorerSplineForm(rep, New RepositoryObjectHandle(cmd))
        ' Parented to the main MDI window, like the program's own editor windows.
        f.MdiParent = main
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Editor(ByVal f As Form) As RuleTreeSplineEditorUserControl
        ' The first spline editor control inside the form. The indexing throws when the form holds
        ' none.
        Return All(Of RuleTreeSplineEditorUserControl)(f)(0)
    End Function

    ''' <summary>Puts one rule per REGION value (and a Null rule) at the top of the editor's tree.</summary>
    Private Function AddRegionRules(ByVal ed As RuleTreeSplineEditorUserControl) As RuleTreeRuleCollection
        ' For REGION the factory yields five rules: North, South, East, West, and a Null rule for
        ' row 8.
        For Each r As RuleTreeRule In RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(Sales.Columns("REGION"))
            ed.RuleTree.Rules.Add(r)
        Next
        ' Refresh and DoEvents build cards for the new rules, which Card needs in order to find
        ' them by description.
        ed.Refresh()
        Application.DoEvents()
        Return ed.RuleTree.Rules
    End Function

    Private Shared Function Rule(ByVal rules As RuleTreeRuleCollection, ByVal desc As String) As RuleTreeRule
        ' The first rule in the collection with that description. Throws when none matches.
        Return rules.ToListOf.First(Function(r) r.Description = desc)
    End Function

    Private Function Column(ByVal name As String) As AnsiMetaDataObject
        ' Column reference in the form that rule conditions take, built from the stored result's
        ' column.
        Return DataTableSqlDialect.MetaDataObject(Sales.Columns(name))
    End Function

    Private Function Count(ByVal r As RuleTreeRule) As Integer
        ' Rows shown by the rule's DataView over Sales. As
        ' ElseTakesRowsNoSiblingTakesAndChildrenNarrowTheirParent shows, this view already applies
        ' the filters of the rule's ancestors.
        Return r.DataView(Sales).Count
    End Function

    Private Function SalesTable() As AnsiMetaDataObject
        ' Names only the SALES table, which is the target a DataSourceRuleTreeCommand runs its
        ' generated SQL against.
        Return New AnsiMetaDataObject With {.Object = "SALES"}
    End Function

    Private Function Models(ByVal type As String) As RepositoryObjectHandleCollection
        ' Every stored object of the type in the default repository, including those left behind
        ' by earlier tests of the fixture.
        Return rep.GetObjectsByType(type).Items
    End Function

    Private Function Stored(ByVal type As String, ByVal desc As String) As RepositoryObject
        ' Loads the first stored object of the type whose handle carries the description. Throws
        ' when there is none.
        Return rep.GetObject(Models(type).Cast(Of RepositoryObjectHandle)().First(Function(h) h.Description = desc))
    End Function

#End Region

#Region "Jobs"

    ' Segment... on the result in Recent Analysis opens the explorer on its stored rows.
    <Test>
    Public Sub SegmentOpensExplorerOverStoredResult()
        ' Recent Analysis is found among the main window's MDI children, and its folder control is
        ' the first one inside it.
        Dim rfc As RepositoryFolderControl = All(Of RepositoryFolderControl)(main.MdiChildren.First(Function(c) c.Text = "Recent Analysis"))(0)
        ' The result has to be selected before the menu is built, because CloneSelectedHandles
        ' hands the current selection to setupContextMenu.
        Ctl(Of ListView)(rfc, "FolderListView").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = cmd.Description).Selected = True
        Dim menu As ContextMenu = CType([Call](rfc, "setupContextMenu", [Call](rfc, "CloneSelectedHandles")), ContextMenu)
        menu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "&Segment...").PerformClick()
        Dim f As RuleTreeExplorerSplineForm = Opened(Of RuleTreeExplorerSplineForm)()
        Assert.AreEqual("New Segmentation", f.Text)
        ' Ten rows, the whole stored result, shows that the explorer reads cmd's stored rows.
        Assert.AreEqual(10, Editor(f).SourceTable.Rows.Count)
        Assert.IsNotNull(Card(f, "New Segmentation"))
    End Sub

    ' Segment New Snapshot... on a table stores a Table Snapshot and segments its rows.
    <Test>
    Public Sub SnapshotOfTableOpensExplorerOnItsRows()
        ' Browser over the Firebird source. The first node of its tree holds the database objects,
        ' and SALES is among them.
        Dim b As New DataSourceObjectBrowserForm(ds)
        b.Show()
        Application.DoEvents()
        Dim tree As TreeView = Ctl(Of TreeView)(b, "DataSourceTreeView")
        Dim node As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "SALES")
        tree.SelectedNode = node
        ' The private menu builder is called by reflection for the chosen node, and its item is
        ' clicked without the menu being shown.
        Dim menu As ContextMenu = CType([Call](b, "setupContextMenu", node), ContextMenu)
        menu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "&Segment New Snapshot...").PerformClick()
        Dim f As RuleTreeExplorerSplineForm = Opened(Of RuleTreeExplorerSplineForm)()
        ' Counts snapshots across the shared repository, so this relies on no other test in the
        ' fixture storing a Table Snapshot.
        Assert.AreEqual(1, Models("Table Snapshot").Count)
        Assert.AreEqual(10, Editor(f).SourceTable.Rows.Count)
    End Sub

    ' A card's Add Sub Rule panel adds a rule per value; Edit Sub Rules cuts one away.
    <Test>
    Public Sub AddSubRulePerValueThenCutOneInEditSubRules()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Dim ed As RuleTreeSplineEditorUserControl = Editor(f)
        Menu(Card(f, "New Segmentation"), "AddSubRuleToolStripMenuItem")
        Dim add As RuleTreeNewRuleUserControl = Opened(Of RuleTreeNewRuleUserControl)()
        ' Asks for a value-list rule, one separate rule per value, each carrying a row-count
        ' aggregate.
        Ctl(Of RadioButton)(add, "LOVRuleRadioButton").Checked = True
        Ctl(Of CheckBox)(add, "AddAsSeperateRulesCheckBox").Checked = True
        Ctl(Of RadioButton)(add, "AggCountRadioButton").Checked = True
        ' Clearing the selection first leaves REGION as the only selected column.
        Ctl(Of ListBox)(add, "DataColumnsListBox").ClearSelected()
        Ctl(Of ListBox)(add, "DataColumnsListBox").SelectedItem = "REGION"
        Ctl(Of ListBox)(add, "DataColumnsListBox").ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "Add Values Filter").PerformClick()
        ' One rule per REGION value plus Null: North, South, East, West and Null.
        Assert.AreEqual(5, ed.RuleTree.Rules.Count)
        ' North covers rows 1, 2 and 9.
        Assert.AreEqual(3, ed.DataViewCache.RuleRowCount(Rule(ed.RuleTree.Rules, "REGION = North")))
        Assert.IsInstanceOf(Of RuleTreeDataRowCountAggregate)(Rule(ed.RuleTree.Rules, "REGION = North").DataAggregates(0))

        Menu(Card(f, "New Segmentation"), "EditSubRulesToolStripMenuItem")
        Dim sub1 As RuleTreeRuleCollectionEditorForm = Opened(Of RuleTreeRuleCollectionEditorForm)()
        ' Cut removes the Null rule from the dialog's list. Only FormOKButton commits that change
        ' to the tree.
        Ctl(Of ListView)(sub1, "RulesListView").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Null").Selected = True
        Tool(sub1, "CutToolStripButton").PerformClick()
        Ctl(Of Button)(sub1, "FormOKButton").PerformClick()
        Application.DoEvents()
        Assert.AreEqual(4, ed.RuleTree.Rules.Count)
        ' The Null card is gone as well as the rule, so the explorer redrew its cards after OK.
        Assert.IsFalse(All(Of RuleTreeStatisticsSummaryUserControl)(f).Any(Function(c) Ctl(Of TextBox)(c, "DescTextBox").Text = "Null"))
    End Sub

    ' The Add Sub Rule window holds all its controls, however its host scales it, and
    ' Cancel closes it.
    <Test>
    Public Sub AddSubRuleWindowShowsAllItsControls()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Menu(Card(f, "New Segmentation"), "AddSubRuleToolStripMenuItem")
        Dim add As RuleTreeNewRuleUserControl = Opened(Of RuleTreeNewRuleUserControl)()
        ' The host form is taken before Cancel because Cancel disposes it.
        Dim host As Form = add.ParentForm
        For Each c As Control In add.Controls
            ' Each direct child must lie fully inside the control's client area. The child's name
            ' becomes the failure message.
            Assert.IsTrue(add.ClientRectangle.Contains(c.Bounds), c.Name)
        Next
        Ctl(Of Button)(add, "CancelRuleTypeButton").PerformClick()
        Assert.IsTrue(host.IsDisposed)
    End Sub

    ' Save stores the model; reopened, its rules, conditions and aggregates still hold.
    <Test>
    Public Sub SavedModelReopensWithItsRules()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Dim ed As RuleTreeSplineEditorUserControl = Editor(f)
        ' North matches rows 1, 2 and 9, whose amounts are 10, 20 and null.
        Dim north As RuleTreeRule = Rule(AddRegionRules(ed), "REGION = North")
        ' AMOUNT from 15 to 100 with both ends included and nulls excluded, so under North only
        ' row 2 (amount 20) is Big.
        Dim range As New RuleTreeScalarRangeCondition(Column("AMOUNT"), 15, 100, False)
        north.Rules.Add(New RuleTreeConditionalRule("Big", range))
        ' The Else child takes North's other rows: row 1, and row 9, whose null amount no range
        ' takes.
        north.Rules.Add(New RuleTreeElseRule)
        ed.RuleTree.DataAggregates.Add(New RuleTreeDataColumnAggregate("AMOUNT", "Sum"))
        Tool(f, "SaveToolStripButton").PerformClick()
        f.Close()
        ' With the cache cleared, the model is read back from storage instead of being reused from
        ' memory.
        rep.ClearCache()

        Dim model As RepositoryObject = Stored("Rule Discovery Model", "New Segmentation")
        Dim ed2 As RuleTreeSplineEditorUserControl = Editor(EditorFormFactory.OpenDefaultEditor(model))
        Dim north2 As RuleTreeRule = Rule(ed2.RuleTree.Rules, "REGION = North")
        Assert.AreEqual(1, ed2.DataViewCache.RuleRowCount(north2.Rules(0)))
        Assert.AreEqual(2, ed2.DataViewCache.RuleRowCount(north2.Rules(1)))
        ' The Sum added above plus one aggregate the tree already carried gives two.
        Assert.AreEqual(2, ed2.RuleTree.DataAggregates.Count)
    End Sub

    ' Yes to saving at close, when the save fails (its passphrase prompt cancelled), keeps the
    ' model open with its edits.
    <Test>
    Public Sub ModelStaysOpenWhenItsSaveFails()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        AddRegionRules(Editor(f))
        ' Marks the explorer as changed so that Close asks whether to save.
        f.HasChanges = True
        CType(Member(f, "_rtd"), RepositoryObject).EncryptionSettings = UnknownPassphrase()
        Pressing(AddressOf f.Close, "Yes", "Cancel")
        ' After the failed save the form is not disposed and still counts as changed, so the edits
        ' remain in the open window.
        Assert.IsFalse(f.IsDisposed)
        Assert.IsTrue(f.HasChanges)
    End Sub

    ' Create model works in the model's own repository, whichever repository is the default.
    <Test>
    Public Sub ModelMappingOpensOnTheModelsRepository()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Try
            Using other As New TestRepository
                Tool(f, "CreateXMToolStripButton").PerformClick()
                Dim map As RepositoryObjectMappingForm = Opened(Of RepositoryObjectMappingForm)()
                map.Close()
                ' The mapping form keeps the model's repository rep, even though another
                ' repository exists while it opens.
                Assert.AreSame(rep, Member(map, "Repository"))
            End Using
        Finally
            ' Puts rep back as the default whatever the Using block left behind, so later tests
            ' still resolve objects through it.
            Repository.DefaultRepository = rep
        End Try
    End Sub

    ' Create model for checked nodes, mapped onto SALES and run, stores a Model Execution.
    <Test>
    Public Sub CheckedRulesRunAsSqlAgainstTheMappedTable()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        ' Only South exports, so only its rows should come back from the run.
        Rule(AddRegionRules(Editor(f)), "REGION = South").ExportRows = True
        Tool(f, "CreateXMToolStripButton").PerformClick()
        Dim map As RepositoryObjectMappingForm = Opened(Of RepositoryObjectMappingForm)()
        Dim tabs As TabControl = Ctl(Of TabControl)(map, "MappingTabControl")
        ' The second tab holds the data source mapping.
        tabs.SelectedIndex = 1
        Application.DoEvents()
        Dim mc As DataSourceMappingUserControl = All(Of DataSourceMappingUserControl)(map)(0)
        ' The first data source in the list, which in this fixture is the Firebird one.
        Ctl(Of ComboBox)(mc, "TargetDataSourceComboBox").SelectedIndex = 0
        Dim tv As TreeView = Ctl(Of TreeView)(mc, "MetaDataObjectsTreeView")
        ' A node four levels down the metadata tree is selected, and the target table's name is
        ' then typed in.
        tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes(0).Nodes(0)
        Ctl(Of TextBox)(mc, "TargetMetadataTextBox").Text = "SALES"
        Ctl(Of Button)(map, "ExecuteButton").PerformClick()
        ' Execution completes after the click returns. The loop pumps messages until a Result tab
        ' appears, and gives up after 30 seconds so a hang fails the assertions instead of
        ' blocking the run.
        Dim until As Date = Now.AddSeconds(30)
        While Not tabs.TabPages.Cast(Of TabPage)().Any(Function(p) p.Text = "Result") AndAlso Now < until
            Application.DoEvents()
        End While
        Dim run As DataSourceRuleTreeCommand = Stored("Model Execution", "New Segmentation")
        ' Passing ErrorText as the message shows the database's error when the run fails.
        Assert.IsNull(run.ErrorText, run.ErrorText)
        Assert.AreEqual({"REGION = South"}, run.Result.Rows.Cast(Of DataRow)().Select(Function(r) r("RULE_NAME")).Distinct().ToArray())
        ' South is rows 3, 4 and 10, each returned once.
        Assert.AreEqual(3, run.Result.Rows.Count)
    End Sub

    ' A Model Execution opens with its rows and SQL, and Execute runs it again as a new one.
    <Test>
    Public Sub ModelExecutionShowsRowsAndReruns()
        Dim tree As New RuleTree With {.Description = "Apple model"}
        ' Apple appears in rows 1, 3, 6 and 8, so the run returns four rows.
        tree.Rules.Add(New RuleTreeConditionalRule("Apples", New RuleTreeInListCondition(Column("PRODUCT"), {"Apple"}, False)) With {.ExportRows = True})
        Dim run As New DataSourceRuleTreeCommand(ds, SalesTable(), tree)
        run.Repository = rep
        run.Execute()
        run.Persist()
        ' Other tests also store Model Executions, so the count is compared relative to this
        ' starting value.
        Dim before As Integer = Models("Model Execution").Count

        Dim uc As DataSourceRuleCommandUserControl = All(Of DataSourceRuleCommandUserControl)(EditorFormFactory.OpenDefaultEditor(run))(0)
        StringAssert.StartsWith("4/4 Rows", All(Of StatusStrip)(uc)(0).Items("RowCountToolStripLabel").Text)
        ' The generated SQL labels each row with the rule's description as rule_name.
        StringAssert.Contains("'Apples' as rule_name", Ctl(Of RichTextBox)(uc, "CommandTextRichTextBox").Text)
        Tool(uc, "ExecuteToolStripButton").PerformClick()
        ' Execute stores one more Model Execution than before, and its row count is again 4/4.
        Assert.AreEqual(before + 1, Models("Model Execution").Count)
        StringAssert.StartsWith("4/4 Rows", All(Of StatusStrip)(uc)(0).Items("RowCountToolStripLabel").Text)
    End Sub

    ' Filter in a SQL result opens a rule tree; checking a rule narrows the grid to its rows.
    <Test>
    Public Sub FilterWindowNarrowsSqlResultToCheckedRule()
        Dim editorForm As Form = EditorFormFactory.OpenDefaultEditor(cmd)
        Tool(editorForm, "FilterToolStripButton").PerformClick()
        Application.DoEvents()
        Dim filter As RuleTreeSplineEditorUserControl = Opened(Of RuleTreeSplineEditorUserControl)()
        Menu(Card(filter, "New Segmentation"), "AddSubRuleToolStripMenuItem")
        Dim add As RuleTreeNewRuleUserControl = Opened(Of RuleTreeNewRuleUserControl)()
        Ctl(Of ListBox)(add, "DataColumnsListBox").ClearSelected()
        Ctl(Of ListBox)(add, "DataColumnsListBox").SelectedItem = "AMOUNT"
        Ctl(Of ListBox)(add, "DataColumnsListBox").ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "Add Range Filter").PerformClick()
        ' The range condition that Add Range Filter gave the first rule.
        Dim range As RuleTreeScalarRangeCondition = CType(filter.RuleTree.Rules(0), RuleTreeConditionalRule).Conditions(0)
        ' From 50 upward with nulls out: amounts 50, 60, 70, 80 and 100, so five of the ten rows.
        range.ValueMin = 50
        range.IncludeNull = False
        Application.DoEvents()
        ' Checking export on the rule's card applies the rule to the SQL result grid, whose row
        ' count box then reads 5/10.
        Ctl(Of CheckBox)(Card(filter, "AMOUNT Value Range"), "ExportCheckBox").Checked = True
        Application.DoEvents()
        StringAssert.StartsWith("5/10 Rows", Ctl(Of TextBox)(editorForm, "RowCountTextBox").Text)
    End Sub

#End Region

#Region "Rules the jobs rest on"

    ' A value list matches the ticked values; nulls only when IncludeNull is set; nothing ticked
    ' leaves the nulls or no row at all.
    <Test>
    Public Sub ValueListConditionMatchesTickedValuesAndNullsOnlyWhenIncluded()
        ' The list holds North and South, but only North is ticked and nulls are out: rows 1, 2
        ' and 9, three rows.
        Dim c As New RuleTreeInListCondition(Column("REGION"), {"North", "South"}, {True, False}, False)
        Dim r As New RuleTreeConditionalRule("r", c)
        Assert.AreEqual(3, Count(r))
        c.IncludeNull = True
        ' Row 8, the null region, joins the three North rows, giving four.
        Assert.AreEqual(4, Count(r))
        ' Unticks every value, so only the null row still matches while IncludeNull is set.
        c.SetAllRuleDomain(False)
        Assert.AreEqual(1, Count(r))
        c.IncludeNull = False
        ' With nothing ticked and nulls excluded, no row matches.
        Assert.AreEqual(0, Count(r))
    End Sub

    ' A range takes both ends; a null passes only with IncludeNull. Null conditions split the rest.
    <Test>
    Public Sub RangeIncludesBothEndsAndNullConditionsSplitNulls()
        ' 20 to 60 with both ends included: amounts 20, 30, 40, 50 and 60, five rows.
        Dim range As New RuleTreeScalarRangeCondition(Column("AMOUNT"), 20, 60, False)
        Assert.AreEqual(5, Count(New RuleTreeConditionalRule("r", range)))
        range.IncludeNull = True
        ' Row 9's null amount joins, giving six.
        Assert.AreEqual(6, Count(New RuleTreeConditionalRule("r", range)))
        ' True selects the nulls: PRODUCT is null only in row 9. False selects the other nine
        ' rows.
        Assert.AreEqual(1, Count(New RuleTreeConditionalRule("r", New RuleTreeNullCondition(Column("PRODUCT"), True))))
        Assert.AreEqual(9, Count(New RuleTreeConditionalRule("r", New RuleTreeNullCondition(Column("PRODUCT"), False))))
    End Sub

    ' Else takes what no sibling takes, nulls included; a child rule adds to its parent's filter,
    ' and an Else alone takes all of its parent's rows.
    <Test>
    Public Sub ElseTakesRowsNoSiblingTakesAndChildrenNarrowTheirParent()
        Dim tree As New RuleTree
        ' Keeps only the North and South segments, leaving East, West and the null region to the
        ' Else rule.
        For Each r As RuleTreeRule In RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(Sales.Columns("REGION"))
            If r.Description = "REGION = North" OrElse r.Description = "REGION = South" Then tree.Rules.Add(r)
        Next
        Dim otherwise As New RuleTreeElseRule
        tree.Rules.Add(otherwise)
        ' East's 2 rows, West's 1 and row 8 with a null region give 4.
        Assert.AreEqual(4, Count(otherwise))
        Dim north As RuleTreeRule = tree.Rules(0)
        north.Rules.Add(New RuleTreeConditionalRule("Pear", New RuleTreeInListCondition(Column("PRODUCT"), {"Pear"}, False)))
        Dim rest As New RuleTreeElseRule
        north.Rules.Add(rest)
        ' Pear under North matches only row 2.
        Assert.AreEqual(1, Count(north.Rules(0)))
        ' The inner Else takes rows 1 and 9. Row 9's null product fails the Pear list, so it falls
        ' to the Else.
        Assert.AreEqual(2, Count(rest))
        north.Rules.RemoveAt(0)
        ' With Pear removed, the Else alone takes all three North rows.
        Assert.AreEqual(3, Count(rest))
    End Sub

    ' Up to 20 distinct values make a value list, more a min-max range; segments cover each row once.
    <Test>
    Public Sub FactoryPicksListOrRangeAndSegmentsCoverEachRowOnce()
        Dim wide As New DataTable
        wide.Columns.Add("N", GetType(Integer))
        ' 21 distinct values, one more than the 20 that still make a value list.
        For i As Integer = 1 To 21
            wide.Rows.Add(i)
        Next
        ' REGION has four distinct values, so it gets a value list.
        Assert.IsInstanceOf(Of RuleTreeInListCondition)(RuleTreeRuleFactory.BuildDefaultRuleTreeCondition(Sales.Columns("REGION")))
        Dim range As RuleTreeScalarRangeCondition = RuleTreeRuleFactory.BuildDefaultRuleTreeCondition(wide.Columns("N"))
        ' Above the limit, the range runs from the column's minimum 1 to its maximum 21.
        Assert.AreEqual({1, 21}, {range.ValueMin, range.ValueMax})
        Dim segments As RuleTreeRuleCollection = RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(Sales.Columns("PRODUCT"))
        ' Apple, Pear and Plum, plus a Null rule for row 9.
        Assert.AreEqual(4, segments.Count)
        ' 4 Apple + 3 Pear + 2 Plum + 1 Null = 10, so each row falls in exactly one segment.
        Assert.AreEqual(10, segments.ToListOf.Sum(Function(r) Count(r)))
    End Sub

    ' Values that differ only in case make segments that each count only their own rows.
    <Test>
    Public Sub SegmentsOfValuesDifferingInCaseCountOnlyTheirOwnRows()
        Dim cities As New DataTable
        cities.Columns.Add("CITY")
        ' DataTable string comparisons ignore case by default, yet the segments must count 2 for
        ' London and 1 for london.
        For Each c As String In {"London", "London", "london"}
            cities.Rows.Add(c)
        Next
        Dim counts As Dictionary(Of String, Integer) = RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(cities.Columns("CITY")).ToListOf.ToDictionary(Function(r) r.Description, Function(r) r.DataView(cities).Count)
        Assert.AreEqual({2, 1}, {counts("CITY = London"), counts("CITY = london")})
    End Sub

    ' Export repeats a row for each exporting rule with its classification; the tree's filter keeps
    ' it once; with nothing exporting, export gives every row.
    <Test>
    Public Sub ExportRepeatsRowsPerExportingRuleAndFilterKeepsThemOnce()
        Dim tree As New RuleTree
        Dim north As New RuleTreeConditionalRule("North", New RuleTreeInListCondition(Column("REGION"), {"North"}, False))
        tree.Rules.Add(north)
        ' With no rule exporting, export returns every row, ten.
        Assert.AreEqual(10, tree.ExportRows(Sales, True).Rows.Count)
        north.Rules.Add(New RuleTreeConditionalRule("Pear", New RuleTreeInListCondition(Column("PRODUCT"), {"Pear"}, False)))
        ' The assertion below shows that after this call both North and its Pear child export.
        north.SetExportRows(True)
        north.Rules(0).ExportClassificationDescription = "pears"
        Dim rows As DataTable = tree.ExportRows(Sales, True)
        ' North's rows 1, 2 and 9 appear once each under "North", and row 2 appears again under
        ' its child's classification "pears": four rows, with row 2 twice.
        Assert.AreEqual({"North", "North", "North", "pears"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("rule_id"))).ToArray())
        ' The tree's own filter shows each North row once, three rows.
        Assert.AreEqual(3, tree.DataView(Sales).Count)
    End Sub

    ' The generated SQL returns, per exporting rule, the rows the rule's filter shows in memory,
    ' children of a rule that doesn't export and the null row an Else takes included.
    <Test>
    Public Sub ModelSqlReturnsTheRowsEachExportingRuleFilters()
        Dim tree As New RuleTree
        For Each r As RuleTreeRule In RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(Sales.Columns("REGION"))
            If r.Description = "REGION = North" OrElse r.Description = "REGION = South" Then tree.Rules.Add(r)
        Next
        ' The Else over East, West and the null region exports, and so does South at index 1.
        ' North itself does not export, only its child added below.
        tree.Rules.Add(New RuleTreeElseRule With {.ExportRows = True})
        tree.Rules(1).ExportRows = True
        ' North rows with AMOUNT between 15 and 100: only row 2.
        tree.Rules(0).Rules.Add(New RuleTreeConditionalRule("Amount 15-100", New RuleTreeScalarRangeCondition(Column("AMOUNT"), 15, 100, False)) With {.ExportRows = True})
        ' DeepClone gives the command its own copy, so the in-memory counts below run on the
        ' original tree.
        Dim run As New DataSourceRuleTreeCommand(ds, SalesTable(), tree.DeepClone)
        run.Execute()
        Assert.IsNull(run.ErrorText, run.ErrorText)
        ' The SQL is one select per exporting rule, joined with union all.
        StringAssert.Contains("union all", run.ExecutedCommand)
        ' Each exporting rule must return as many rows through SQL as its filter shows in memory:
        ' 1 for the Amount child, 3 for South and 4 for the Else.
        For Each r As RuleTreeRule In {tree.Rules(0).Rules(0), tree.Rules(1), tree.Rules(2)}
            Assert.AreEqual(Count(r), run.Result.Select("RULE_NAME = '" & r.Description & "'").Length, r.Description)
        Next
    End Sub

    ' A model over a table that isn't there keeps the database's error and no rows.
    <Test>
    Public Sub ModelOnMissingTableKeepsTheError()
        Dim tree As New RuleTree
        ' A not-null condition on ID matches every row, so any failure comes from the missing
        ' table, not from the rule.
        tree.Rules.Add(New RuleTreeConditionalRule("All", New RuleTreeNullCondition(Column("ID"), False)) With {.ExportRows = True})
        Dim run As New DataSourceRuleTreeCommand(ds, New AnsiMetaDataObject With {.Object = "NO_SUCH_TABLE"}, tree)
        run.Execute()
        StringAssert.Contains("NO_SUCH_TABLE", run.ErrorText)
        Assert.IsNull(run.Result)
    End Sub

    ' Aggregates run over a rule's rows: a column sum, the share of rows, the share of a sum.
    <Test>
    Public Sub AggregatesRunOverTheRuleRows()
        Dim north As DataView = New RuleTreeConditionalRule("n", New RuleTreeInListCondition(Column("REGION"), {"North"}, False)).DataView(Sales)
        ' North's amounts are 10, 20 and null, which sum to 30.
        Assert.AreEqual(30, New RuleTreeDataColumnAggregate("AMOUNT", "Sum").Calculate(north))
        ' North has 3 of the 10 rows, a share of 0.3.
        Assert.AreEqual(0.3, New RuleTreeCoverageAggregate(True).Calculate(north), 0.0001)
        ' North's 30 out of the total AMOUNT of 460, which is 10 through 100 with row 9's null
        ' skipped.
        Assert.AreEqual(30 / 460, New RuleTreeDataColumnAggregateSubSetRatio("AMOUNT", "Sum").Calculate(north), 0.0001)
        ' Over the whole result the row count is ten.
        Assert.AreEqual(10, New RuleTreeDataRowCountAggregate().Calculate(Sales))
    End Sub

    ' A changed rule drops its own and its children's cached rows and those of its Else sibling.
    <Test>
    Public Sub ChangedRuleRefreshesItsChildrenAndElseSibling()
        Dim tree As New RuleTree
        ' The list holds North and South with only North ticked, so r starts with rows 1, 2 and 9.
        Dim c As New RuleTreeInListCondition(Column("REGION"), {"North", "South"}, {True, False}, False)
        Dim r As New RuleTreeConditionalRule("r", c)
        tree.Rules.Add(r)
        ' A plain RuleTreeRule child takes all of its parent's rows.
        r.Rules.Add(New RuleTreeRule("all of r"))
        tree.Rules.Add(New RuleTreeElseRule)
        Dim cache As New RuleTreeDataViewController(cmd, tree)
        ' r has 3 rows, its child the same 3, and the Else sibling the other 7.
        Assert.AreEqual({3, 3, 7}, {cache.RuleRowCount(r), cache.RuleRowCount(r.Rules(0)), cache.RuleRowCount(tree.Rules(1))})
        ' Ticking every listed value widens r to North and South. RuleChanged has to drop the
        ' cached counts of r, its child and the Else sibling, or the old 3, 3, 7 would come back.
        c.SetAllRuleDomain(True)
        cache.RuleChanged(r)
        ' North and South give 6 for r and for its child. The Else now holds East, West and the
        ' null region, 4.
        Assert.AreEqual({6, 6, 4}, {cache.RuleRowCount(r), cache.RuleRowCount(r.Rules(0)), cache.RuleRowCount(tree.Rules(1))})
    End Sub

    ' Two models over the same source with the same leaves in another order share a kin id.
    <Test>
    Public Sub KinIdFollowsLeafConditionsNotTheirOrder()
        Dim a As New RuleTreeDiscoveryModelRepositoryObject(New RepositoryObjectHandle(cmd)) With {.Repository = rep}
        Dim b As New RuleTreeDiscoveryModelRepositoryObject(New RepositoryObjectHandle(cmd)) With {.Repository = rep}
        Dim segments As RuleTreeRuleCollection = RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(Sales.Columns("REGION"))
        For i As Integer = 0 To segments.Count - 1
            a.RuleTree.Rules.Add(segments(i).DeepClone)
            ' b receives the same segments in reverse order, each as a separate clone.
            b.RuleTree.Rules.Add(segments(segments.Count - 1 - i).DeepClone)
        Next
        ' The kin identifiers are compared after both models are persisted.
        a.Persist()
        b.Persist()
        Assert.AreEqual(a.KinIdentifier, b.KinIdentifier)
        b.RuleTree.Rules.RemoveAt(0)
        b.Persist()
        ' With one leaf fewer, b's kin identifier no longer matches a's.
        Assert.AreNotEqual(a.KinIdentifier, b.KinIdentifier)
    End Sub

    ' Edit > Copy on one card and Edit > Paste on another puts a copy of the rule under it.
    <Test>
    Public Sub CopiedRulePastesUnderAnotherRule()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Dim rules As RuleTreeRuleCollection = AddRegionRules(Editor(f))
        Menu(Card(f, "REGION = North"), "EditCopyToolStripMenuItem")
        Menu(Card(f, "REGION = South"), "EditPasteToolStripMenuItem")
        Dim pasted As RuleTreeRule = Rule(rules, "REGION = South").Rules(0)
        Assert.AreEqual("REGION = North", pasted.Description)
        ' The pasted copy gets an identifier of its own.
        Assert.AreNotEqual(Rule(rules, "REGION = North").Identifier, pasted.Identifier)
        ' Under South, North's condition matches no row, so the pasted rule counts 0.
        Assert.AreEqual(0, Editor(f).DataViewCache.RuleRowCount(pasted))
    End Sub

    ' Edit Sub Rules copies rules and pastes them into another rule's empty list.
    <Test>
    Public Sub SubRulesCopyPastesIntoAnEmptyList()
        Dim f As RuleTreeExplorerSplineForm = Segment()
        Dim rules As RuleTreeRuleCollection = AddRegionRules(Editor(f))
        Menu(Card(f, "New Segmentation"), "EditSubRulesToolStripMenuItem")
        Dim top As RuleTreeRuleCollectionEditorForm = Opened(Of RuleTreeRuleCollectionEditorForm)()
        ' Selects the first row of the top-level list. The final assertion shows this is the East
        ' segment.
        Ctl(Of ListView)(top, "RulesListView").Items(0).Selected = True
        Tool(top, "CopyToolStripButton").PerformClick()
        ' Closing without OK still leaves the copied rule available for the paste below.
        top.Close()
        Menu(Card(f, "REGION = North"), "EditSubRulesToolStripMenuItem")
        Dim north As RuleTreeRuleCollectionEditorForm = Opened(Of RuleTreeRuleCollectionEditorForm)()
        Tool(north, "PasteToolStripButton").PerformClick()
        Ctl(Of Button)(north, "FormOKButton").PerformClick()
        ' North had no sub rules before, so the pasted East segment becomes its only child.
        Assert.AreEqual({"REGION = East"}, Rule(rules, "REGION = North").Rules.ToListOf.Select(Function(r) r.Description).ToArray())
    End Sub

#End Region

End Class
