Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Tracing, window and grid memory, the host windows, row highlighting and the Debug and Help
''' menus.
''' </summary>
<TestFixture>
Public Class UITests

#Region " Helpers "

    ''' <summary>Runs the action and closes the first modal window that it opens.</summary>
    Private Shared Function CloseModal(ByVal action As Action) As Form
        ' Snapshot of the forms open before the action, so any form missing from it is one the
        ' action opened.
        Dim before As Form() = Application.OpenForms.Cast(Of Form).ToArray
        Dim seen As Form = Nothing
        ' The action blocks while a modal dialog runs, but a Windows Forms timer still ticks on
        ' that dialog's message loop, so this handler polls every 200 ms for the new form.
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                seen = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) Not before.Contains(f))
                                ' The timer is stopped before closing so a later tick cannot close
                                ' a second form; closing the dialog ends its modal loop and lets
                                ' the action return.
                                If seen IsNot Nothing Then tm.Stop() : seen.Close()
                            End Sub
        tm.Start()
        ' Returns Nothing if the action opened no form; the returned dialog is closed, and callers
        ' read its text and fields after that.
        action()
        tm.Dispose()
        Return seen
    End Function

    ''' <summary>Selects rows as the user does: the grid then raises SelChange.</summary>
    Private Shared Sub UserSelects(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal ParamArray rows As Integer())
        ' Clearing first makes the selection exactly the rows given.
        g.SelectedRows.Clear()
        For Each r As Integer In rows
            g.SelectedRows.Add(r)
        Next
        ' Adding to SelectedRows does not stand in for a user's selection, so the private delegate
        ' behind SelChange is fetched by reflection and invoked with this grid as sender, running
        ' every attached handler. If nothing had subscribed, the field would be Nothing and
        ' DynamicInvoke would throw.
        Dim raise As [Delegate] = CType(GetType(C1.Win.C1TrueDBGrid.C1TrueDBGrid).GetField("SelChangeEvent", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(g), [Delegate])
        raise.DynamicInvoke(g, New C1.Win.C1TrueDBGrid.CancelEventArgs())
    End Sub

    ''' <summary>A result grid window on this table, as the program opens one.</summary>
    Private Shared Function ShowGrid(ByVal hand As RepositoryObjectHandle, ByVal t As DataTable) As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ' Wraps the table in an unsorted, unfiltered view, so grid rows keep the table's row
        ' order.
        Return ShowGrid(hand, New DataView(t))
    End Function

    Private Shared Function ShowGrid(ByVal hand As RepositoryObjectHandle, ByVal dv As DataView) As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ' The window is titled with the table name; hand may be Nothing when the grid belongs to
        ' no repository object.
        Dim host As New UserControlHostForm(dv.Table.TableName, New SimpleDataSetUserControl(hand, dv))
        host.Show()
        Pump(Function() True)
        ' The host's first control is the user control, and its member "Grid" is the grid the
        ' tests drive.
        Return CType(Member(host.Controls(0), "Grid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
    End Function

    Private Shared Function People() As DataTable
        Dim t As New DataTable("People")
        t.Columns.Add("NAME")
        t.Columns.Add("NOTE")
        ' Four rows, indexed 0 Ann, 1 Bob, 2 Cid, 3 Dee; Cid's NOTE is DBNull, so the NOTE column
        ' holds a null.
        For Each n As String In {"Ann", "Bob", "Cid", "Dee"}
            t.Rows.Add(n, If(n = "Cid", CObj(DBNull.Value), "note " & n))
        Next
        Return t
    End Function

#End Region

    ' /DEBUG, in any letter case, shows the Debug menu.
    <Test>
    Public Sub DebugSwitchShowsDebugMenu()
        Using t As TestRepository = NewRepository()
            ' Lowercase here and uppercase in the next test cover the letter case of the switch.
            Dim f As MainForm = StartProgram(t.FileName, "/debug")
            Assert.IsTrue(CType(Member(f, "DebugMenuItem"), MenuItem).Visible)
            f.Close()
        End Using
    End Sub

    ' Debug > Repository Info shows the Firebird information of the repository.
    <Test>
    Public Sub RepositoryInfoShowsFirebirdMonitor()
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName, "/DEBUG")
            CType(Member(f, "DebugRepositoryInfoMenuItem"), MenuItem).PerformClick()
            ' The monitor window is found by the type of its first control rather than by title;
            ' First throws if none opened.
            Dim host As Form = Application.OpenForms.Cast(Of Form).First(Function(x) TypeOf x.Controls(0) Is FirebirdMonitorUserControl)
            Dim mon As Control = host.Controls(0)
            Pump(Function() True)
            CType(Member(mon, "RefreshButton"), Button).PerformClick()
            ' info is typed Object, so PageSize and ServerVersion below are resolved late-bound on
            ' whatever the property grid shows after Refresh.
            Dim info As Object = CType(Member(mon, "PropertyGrid"), PropertyGrid).SelectedObject
            Assert.AreEqual(4096, info.PageSize)
            StringAssert.Contains("Firebird", info.ServerVersion)
            host.Close()
            f.Close()
        End Using
    End Sub

    ' Help > About names the edition and the assembly.
    <Test>
    Public Sub AboutNamesEditionAndAssembly()
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            ' The About box is modal, so CloseModal closes it and hands it back for its text to be
            ' checked.
            Dim about As Form = CloseModal(Sub() CType(Member(f, "HelpAboutMenuItem"), MenuItem).PerformClick())
            Assert.AreEqual("About", about.Text)
            ' The message is the edition line, a CRLF, then the assembly's full name, which begins
            ' "Replay, Version=".
            StringAssert.StartsWith("Community Edition (Full)" & vbCrLf & "Replay, Version=", CStr(Member(about, "msgbox_text")))
            f.Close()
        End Using
    End Sub

    ' The result grid's menu offers the grid views, Next Selection, Quick Statistics and a
    ' viewer for each byte array column.
    <Test>
    Public Sub ResultGridToolsWork()
        Dim t As DataTable = People()
        ' A Byte() column is what makes the "Byte Array" submenu appear, with one entry per such
        ' column.
        t.Columns.Add("PHOTO", GetType(Byte()))
        Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(Nothing, t)
        Dim menu As Menu.MenuItemCollection = g.ContextMenu.MenuItems
        Assert.AreEqual({"Grid", "Next Selection", "Quick Statistics", "Byte Array"}, menu.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray)
        Assert.AreEqual("PHOTO", menu(3).MenuItems(0).Text)

        ' Form shows the current record as column name / value pairs; Normal the table again.
        menu(0).MenuItems(2).PerformClick()
        ' The field list is the only ListView among the children of the grid's child controls;
        ' Single fails if there are none or several.
        Dim fields As ListView = g.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of ListView)).Single
        ' Evaluated on each call, so it always reflects the current record; each item's text is
        ' the column name and its first subitem the value.
        Dim record As Func(Of String) = Function() String.Join(",", fields.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text))
        StringAssert.StartsWith("NAME=Ann,NOTE=note Ann", record())
        g.Row = 1
        ' Moving the current row to 1 updates the form view to Bob; StartsWith leaves room for the
        ' PHOTO field that follows.
        StringAssert.StartsWith("NAME=Bob,NOTE=note Bob", record())
        menu(0).MenuItems(0).PerformClick()
        ' Normal hides the panel holding the field list.
        Assert.IsFalse(fields.Parent.Visible)

        UserSelects(g, 1, 3)
        g.Row = 3
        menu(1).PerformClick()
        ' Rows 1 and 3 are selected and the current row is 3, the last of them, so Next Selection
        ' wraps around to row 1.
        Assert.AreEqual(1, g.Row)

        menu(2).PerformClick()
        ' The statistics window is titled "Quick Statistics " followed by the table name.
        Dim stats As Form = OpenForm("Quick Statistics People")
        ' The summary is read from the DataView behind the statistics window's grid.
        Dim summary As DataTable = CType(CType(Member(stats.Controls(0), "Grid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid).DataSource, DataView).Table
        Assert.AreEqual(3, summary.Rows.Count)
        stats.Close()
        g.FindForm.Close()
    End Sub

    ' Rows selected in one view of an object are selected in its other views, and not in
    ' views of other objects.
    <Test>
    Public Sub SelectedRowsAreHighlightedInOtherViews()
        Dim hand As New RepositoryObjectHandle(New RepositoryFolder)
        ' Both grids share one handle and so count as views of one object; each shows its own copy
        ' of the table.
        Dim one As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(hand, People())
        Dim two As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(hand, People())
        ' A separate handle on a separate folder, so this grid belongs to another object.
        Dim other As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(New RepositoryObjectHandle(New RepositoryFolder), People())
        UserSelects(one, 1, 2)
        ' The two copies share row order, so rows 1 and 2 selected in one appear as rows 1 and 2
        ' in two, though the DataRow objects differ.
        Assert.AreEqual({1, 2}, Enumerable.Range(0, two.SelectedRows.Count).Select(Function(i) two.SelectedRows(i)).ToArray)
        Assert.AreEqual(0, other.SelectedRows.Count)
        For Each g As Control In {one, two, other}
            g.FindForm.Close()
        Next
    End Sub

    ' A selection is shown at the rows' places in each view, whatever its sort and filter; a closed
    ' view follows no more.
    <Test>
    Public Sub HighlightFollowsEachViewsSortAndFilter()
        Dim hand As New RepositoryObjectHandle(New RepositoryFolder)
        Dim one As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(hand, People())
        ' This view drops Bob and sorts by name descending, so its rows are 0 Dee, 1 Cid, 2 Ann.
        Dim two As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(hand, New DataView(People(), "NAME <> 'Bob'", "NAME DESC", DataViewRowState.CurrentRows))
        UserSelects(one, 0, 1, 3)
        ' Selecting Ann, Bob and Dee in one maps to Ann at 2 and Dee at 0, while Bob is filtered
        ' out; sorting makes the check independent of selection order.
        Assert.AreEqual({0, 2}, Enumerable.Range(0, two.SelectedRows.Count).Select(Function(i) two.SelectedRows(i)).OrderBy(Function(i) i).ToArray)
        one.FindForm.Close()
        UserSelects(two, 1)
        ' After one is closed, selecting in two leaves one's three selected rows untouched.
        Assert.AreEqual(3, one.SelectedRows.Count)
        two.FindForm.Close()
    End Sub

    ' Ctrl+C copies the selected rows, or every row of the selected columns, a line for each row.
    <Test>
    Public Sub CopyGivesALineForEachRow()
        Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(Nothing, People())
        Dim ctrlC As New KeyEventArgs(Keys.Control Or Keys.C)
        ' OnKeyUp is protected, so it is invoked by reflection; the copy is driven by the key-up
        ' of Ctrl+C.
        Dim keyUp As MethodInfo = GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic)
        UserSelects(g, 1, 3)
        keyUp.Invoke(g, {ctrlC})
        ' Rows 1 and 3 give Bob and Dee, cells joined by tabs, each line, including the last,
        ' ending in CRLF.
        Assert.AreEqual("Bob" & vbTab & "note Bob" & vbCrLf & "Dee" & vbTab & "note Dee" & vbCrLf, Clipboard.GetText)
        g.SelectedRows.Clear()
        ' With no rows selected and column 0 selected, every row's NAME is copied, one line each.
        g.SelectedCols.Add(g.Columns(0))
        keyUp.Invoke(g, {ctrlC})
        Assert.AreEqual("Ann" & vbCrLf & "Bob" & vbCrLf & "Cid" & vbCrLf & "Dee" & vbCrLf, Clipboard.GetText)
        g.FindForm.Close()
    End Sub

    ' Show History lists every version of the object and nothing else.
    <Test>
    Public Sub ShowHistoryListsTheVersions()
        Using t As TestRepository = NewRepository()
            Dim main As MainForm = StartProgram(t.FileName)
            Dim first As RepositoryFolder = t.NewFolder("Version 1")
            ' The clone, given a new description and persisted, is the second version of the same
            ' object.
            Dim second As RepositoryFolder = CType(first.Clone, RepositoryFolder)
            second.Description = "Version 2"
            second.Persist()
            ' An unrelated folder, which must not show up in the history.
            t.NewFolder("Other")
            MainFormFactoryClass.ShowKinForm(t.Repository, New RepositoryObjectHandle(first))
            ' The history window is titled "History of " followed by the object's name.
            Dim f As Form = OpenForm("History of Version 1")
            Dim lv As ListView = CType(Member(f.Controls(0), "FolderListView"), ListView)
            ' The list fills after the window opens, so this waits for the first item;
            ' AreEquivalent then ignores order.
            Pump(Function() lv.Items.Count > 0)
            CollectionAssert.AreEquivalent({"Version 1", "Version 2"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            main.Close()
        End Using
    End Sub

    ' Properties shows the object's search attributes and its storage, in one window per
    ' object.
    <Test>
    Public Sub PropertiesShowAttributesAndStorage()
        Using t As TestRepository = NewRepository()
            Dim main As MainForm = StartProgram(t.FileName)
            Dim hand As New RepositoryObjectHandle(t.NewFolder("Kept"))
            MainFormFactoryClass.ShowKinFormPropertiesForm(t.Repository, hand)
            ' The second call must bring back the window the first opened, not open another.
            MainFormFactoryClass.ShowKinFormPropertiesForm(t.Repository, hand)
            Dim windows As Form() = Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Kept Properties").ToArray
            Assert.AreEqual(1, windows.Length)
            Dim props As RepositoryObjectPropertiesUserControl = CType(windows(0).Controls(0), RepositoryObjectPropertiesUserControl)
            ' The status bar names the encryption state and a positive byte count without leading
            ' zeros.
            StringAssert.IsMatch("^Not encrypted, [1-9][0-9]* Bytes$", props.StatusBar.Text)
            windows(0).Close()
            ' Once the window is closed, asking again opens a new one.
            MainFormFactoryClass.ShowKinFormPropertiesForm(t.Repository, hand)
            Assert.IsNotNull(OpenForm("Kept Properties"))
            main.Close()
        End Using
    End Sub

    ' A regular expression rule added in Tools > Highlighting colours the matching cells.
    <Test>
    Public Sub HighlightingRuleColoursMatchingCells()
        Dim upf As New UserPropertiesForm
        upf.Show()
        ' Clicking this item appends a new regular-expression rule, which then receives the
        ' pattern typed into the box.
        CType(Member(upf, "RegularExpressionToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        CType(Member(upf, "CellFetchRegexTextBox"), TextBox).Text = "^note B"
        ' The new rule is the last entry of the shared formatter list.
        Dim rule As DataGridConditionalCellStyle = DataGridHelper.GridCellFormatters(DataGridHelper.GridCellFormatters.Count - 1)
        rule.BackColor = Drawing.Color.Yellow
        upf.Close()
        Try
            Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(Nothing, People())
            Dim colours As New Dictionary(Of Integer, Drawing.Color)
            ' Records the background fetched for each NOTE cell by row; Refresh repaints and so
            ' raises the fetch.
            AddHandler g.FetchCellStyle, Sub(sender, e) If e.Column.DataColumn.DataField = "NOTE" Then colours(e.Row) = e.CellStyle.BackColor
            g.Refresh()
            ' "^note B" matches Bob's note in row 1 but not "note Ann" in row 0.
            Assert.AreEqual(Drawing.Color.Yellow, colours(1))
            Assert.AreNotEqual(Drawing.Color.Yellow, colours(0))
            g.FindForm.Close()
        Finally
            ' GridCellFormatters is shared state, so the rule is removed even if an assertion
            ' fails, keeping it out of other tests.
            DataGridHelper.GridCellFormatters.Remove(rule)
        End Try
    End Sub

    ' A window's place, the main window's size and the highlighting rules come
    ' back after the window and the program are closed and opened again.
    <Test>
    Public Sub LayoutAndRulesComeBackAfterRestart()
        Using t As TestRepository = NewRepository()
            Dim folder As RepositoryFolder = t.NewFolder("Placed")
            Dim rule As New DataGridRegexMatchCellStyle With {.Regex = "x"}
            Dim main As MainForm = StartProgram(t.FileName)
            main.Size = New Drawing.Size(1000, 700)
            ' The rule is added while the program runs, so it is among the settings kept when the
            ' program closes.
            DataGridHelper.GridCellFormatters.Add(rule)
            Dim f As Form = EditorFormFactory.OpenDefaultEditor(t.Repository, New RepositoryObjectHandle(folder))
            f.Location = New Drawing.Point(123, 45)
            f.Close()
            main.Close()
            ' Resetting the shared list to just the DBNull style before restarting means the rule
            ' found afterwards must have come from saved settings.
            DataGridHelper.GridCellFormatters = New DataGridConditionalCellStyleCollection(New DataGridDBNullCellStyle)

            main = StartProgram(t.FileName)
            ' After the restart the program's repository is Repository.DefaultRepository.
            f = EditorFormFactory.OpenDefaultEditor(Repository.DefaultRepository, New RepositoryObjectHandle(folder))
            Assert.AreEqual(New Drawing.Point(123, 45), f.Location)
            Assert.AreEqual(New Drawing.Size(1000, 700), main.Size)
            ' Single also checks that loading did not duplicate the rule.
            Assert.AreEqual("x", DataGridHelper.GridCellFormatters.OfType(Of DataGridRegexMatchCellStyle).Single.Regex)
            main.Close()
            DataGridHelper.GridCellFormatters = New DataGridConditionalCellStyleCollection(New DataGridDBNullCellStyle)
        End Using
    End Sub

    ' Rules come first to last and the first that matches colours the cell; a pattern that does not
    ' parse turns its box red and leaves the rule as it was.
    <Test>
    Public Sub HighlightingRulesApplyInListOrder()
        Dim saved As DataGridConditionalCellStyleCollection = DataGridHelper.GridCellFormatters
        ' An empty list makes the two rules added below the only ones.
        DataGridHelper.GridCellFormatters = New DataGridConditionalCellStyleCollection
        Dim upf As New UserPropertiesForm
        upf.Show()
        Dim regexBox As TextBox = CType(Member(upf, "CellFetchRegexTextBox"), TextBox)
        For Each pattern As String In {"^note", "^note B"}
            CType(Member(upf, "RegularExpressionToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            regexBox.Text = pattern
        Next
        ' Rule 0 is "^note" and rule 1, the one still being edited, is "^note B".
        DataGridHelper.GridCellFormatters(0).BackColor = Drawing.Color.Yellow
        DataGridHelper.GridCellFormatters(1).BackColor = Drawing.Color.Red
        ' "([" does not parse, so the box turns red and rule 1 keeps "^note B".
        regexBox.Text = "(["
        Assert.AreEqual(Drawing.Color.Red, regexBox.BackColor)
        Assert.AreEqual("^note B", CType(DataGridHelper.GridCellFormatters(1), DataGridRegexMatchCellStyle).Regex)
        ' Given the expectation below, this moves the rule being edited, "^note B", above "^note".
        CType(Member(upf, "NavUpToolStripButton"), ToolStripButton).PerformClick()
        upf.Close()
        Try
            Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ShowGrid(Nothing, People())
            Dim colours As New Dictionary(Of Integer, Drawing.Color)
            AddHandler g.FetchCellStyle, Sub(sender, e) If e.Column.DataColumn.DataField = "NOTE" Then colours(e.Row) = e.CellStyle.BackColor
            g.Refresh()
            ' Ann's note matches only "^note" and comes out yellow; Bob's matches both, and red
            ' "^note B", now first, wins.
            Assert.AreEqual({Drawing.Color.Yellow, Drawing.Color.Red}, {colours(0), colours(1)})
            g.FindForm.Close()
        Finally
            ' The saved list is put back whatever happens, since it is shared.
            DataGridHelper.GridCellFormatters = saved
        End Try
    End Sub

    ' The main window comes back maximized if it was, and keeps its place when the saved one is on
    ' no screen any more.
    <Test>
    Public Sub MainWindowPlaceIsRestoredOnlyOnScreen()
        Dim f As New MainForm
        Dim before As Drawing.Rectangle = f.Bounds
        ' A place at 20000, 20000 lies on no screen, so SetState must leave the bounds as they
        ' were.
        Dim m As New MainFormVisualPropertyMemento With {.Location = New Drawing.Point(20000, 20000), .Size = New Drawing.Size(800, 600)}
        m.SetState(f)
        Assert.AreEqual(before, f.Bounds)
        m.WindowState = FormWindowState.Maximized
        ' Maximized is applied even though the saved place is off every screen.
        m.SetState(f)
        Assert.AreEqual(FormWindowState.Maximized, f.WindowState)
        f.Dispose()
    End Sub

    ' A message is written only when its level is within the chosen level, and never at Silent.
    <Test>
    Public Sub TraceWritesOnlyWithinTheChosenLevel()
        Dim sw As New StringWriter
        Dim listener As New TextWriterTraceListener(sw)
        ' The listener gathers everything TraceLog writes into sw.
        TraceLog.AddListener(listener)
        Try
            ' At Brief an error is written, a trace message is not, and a Silent message is never
            ' written.
            TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Brief
            TraceLog.LogError("brief")
            TraceLog.LogTrace("detail")
            TraceLog.Log(TraceLog.TraceDetailLevel.Silent, "silent")
            ' The exception overload writes a "[Failure] failed" line, then the exception text,
            ' starting with its type and message.
            TraceLog.Log(New InvalidOperationException("boom"), "failed")
        Finally
            ' The level and listener are shared, so they are reset even if logging throws.
            TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Silent
            TraceLog.RemoveListener(listener)
        End Try
        Dim lines As String() = sw.ToString.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' Each line opens with a yyyy-MM-dd HH:mm:ss.fff time stamp and a bracketed level.
        StringAssert.IsMatch("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3} \[Failure\] brief$", lines(0))
        StringAssert.EndsWith("[Failure] failed", lines(1))
        StringAssert.StartsWith("System.InvalidOperationException: boom", lines(2))
        StringAssert.DoesNotContain("detail", sw.ToString)
        StringAssert.DoesNotContain("silent", sw.ToString)
    End Sub

    ' Trace Settings sends the trace to the log file and to a trace window until Stop All.
    <Test>
    Public Sub TraceGoesToLogFileAndWindowUntilStopAll()
        ' A unique temporary log file, deleted at the end.
        Dim file As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".log")
        Dim ts As New TraceSettingsForm
        ts.Show()
        Dim name As TextBox = CType(Member(ts, "TraceFilenameTextBox"), TextBox)
        ' By default the file is the Personal folder's "Replay" plus today's date as yyyyMMdd plus
        ' ".log".
        Assert.AreEqual(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Replay" & Now.ToString("yyyyMMdd") & ".log"), name.Text)
        CType(Member(ts, "TraceDetailListBox"), ListBox).SelectedItem = "Trace"
        CType(Member(ts, "TraceToFileCheckBox"), CheckBox).Checked = True
        CType(Member(ts, "TraceToWindowCheckBox"), CheckBox).Checked = True
        name.Text = file
        CType(Member(ts, "FormOKButton"), Button).PerformClick()
        ' OK with the window option checked opens exactly one trace window.
        Dim window As TraceOutputForm = Application.OpenForms.OfType(Of TraceOutputForm).Single
        TraceLog.LogTrace("first line")
        ' The text reaches the window later, so this waits until it is not empty; a trace message
        ' is tagged [Information].
        Pump(Function() window.Controls.OfType(Of TextBox).Single.Text <> "")
        StringAssert.EndsWith("[Information] first line" & Environment.NewLine, window.Controls.OfType(Of TextBox).Single.Text)

        Dim again As New TraceSettingsForm
        again.Show()
        ' A new settings form shows the file chosen before.
        Assert.AreEqual(file, CType(Member(again, "TraceFilenameTextBox"), TextBox).Text)
        CType(Member(again, "StopAllTracesButton"), Button).PerformClick()
        TraceLog.LogTrace("after stop")
        ' Stop All closes the trace window, and the message logged after it must not reach the
        ' file.
        Pump(Function() window.IsDisposed)
        ' The level is shared, so it is set back to Silent before the assertions.
        TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Silent
        Assert.IsTrue(window.IsDisposed)
        Dim text As String = IO.File.ReadAllText(file)
        IO.File.Delete(file)
        StringAssert.Contains("[Information] first line", text)
        StringAssert.DoesNotContain("after stop", text)
    End Sub

End Class
