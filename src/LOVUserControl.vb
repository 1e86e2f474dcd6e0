' Edits and runs a list-of-values aggregate: the user picks grouping columns, a count option and a
' cardinality filter, executes the aggregate on a background thread, and reads results, drilldowns
' and errors in tabs. Two aggregate references are shared: _agg is the working copy that the
' controls write into, and _persistedAgg is the executed object it was cloned from, and
' populateForm clones again after every execution. Execute copies control values into _agg and
' starts a worker thread that runs the aggregate. That thread then calls back onto the UI thread
' to persist the aggregate and repopulate the form. When _agg is a drilldown, groupings, counting
' and cardinality are disabled, and the drilldown grid becomes the grid for selection,
' highlighting and filtering. Row selections are exchanged with other windows through the
' highlight and memento interfaces, keyed by the persisted aggregate's identifier.
#Region "Usings"

Imports C1.Win.C1TrueDBGrid


#End Region

Public Class LOVUserControl
    Inherits System.Windows.Forms.UserControl
    Implements IRowSelected
    Implements IHighlightRows
    Implements IVisualPropertyMemento

#Region "Private Variables"

    ''' <summary>
    ''' Keeps the row count box's text as it stood when the control loaded, before any filter rebind
    ''' overwrote it.
    ''' </summary>
    Private _rowsText As String
    ''' <summary>
    ''' Starts as the default repository and is replaced by whichever repository a constructor
    ''' receives.
    ''' </summary>
    Private _rep As Repository = Repository.DefaultRepository
    ' _agg is the working copy being edited and executed; _preCloneAgg (via _persistedAgg) is the
    ' last executed, persisted object that it was cloned from.
    Private _agg As DataSourceAggregate
    ''' <summary>
    ''' Starts as Nothing and is only set by initialCopyBeforeEdit, so it stays Nothing until an
    ''' executed aggregate has been shown.
    ''' </summary>
    Private _preCloneAgg As DataSourceAggregate
    ''' <summary>
    ''' Remembers the blob submenu added to the aggregate grid's menu, so the next populateForm can
    ''' remove it before adding it again instead of stacking copies.
    ''' </summary>
    Private _blobAggMenuItem As MenuItem
    ''' <summary>
    ''' Same role as _blobAggMenuItem, but for the submenu added after each filter rebind on
    ''' whichever grid is active.
    ''' </summary>
    Private _filteredGridBlobMenuItem As MenuItem
    ''' <summary>
    ''' Starts True so that CheckedChanged and ValueChanged events raised while the designer and
    ''' Load set up the controls do not count as user edits; populateForm clears it in its Finally.
    ''' </summary>
    Dim Populating As Boolean = True
    ''' <summary>
    ''' Set by somethingChanged on a user edit and reset by every populateForm.
    ''' </summary>
    Dim HasChanges As Boolean = False
#End Region

#Region "Constructors and Initialization"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Acts as the mode switch for the whole control: it returns the aggregate cast to a drilldown,
    ''' or Nothing for a plain aggregate, and every enable/disable and grid choice tests it.
    ''' </summary>
    Private Function _drill() As DataSourceAggregateDrilldown
        If TypeOf _agg Is DataSourceAggregateDrilldown Then
            Return CType(_agg, DataSourceAggregateDrilldown)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps _preCloneAgg without adding logic; reads and writes through either name reach the same
    ''' field.
    ''' </summary>
    Private Property _persistedAgg() As DataSourceAggregate
        Get
            Return _preCloneAgg
        End Get
        Set(ByVal value As DataSourceAggregate)
            _preCloneAgg = value
        End Set
    End Property

    ''' <summary>
    ''' Clones only when ExecutionEnd differs from its default value, that is, when the aggregate
    ''' has been executed. After an execution the executed object becomes _persistedAgg and edits go
    ''' to a fresh clone. An aggregate that has never run is edited in place and _persistedAgg is
    ''' left unchanged.
    ''' </summary>
    Private Sub initialCopyBeforeEdit()
        If _agg.ExecutionEnd <> Nothing Then
            _persistedAgg = _agg
            _agg = _agg.Clone
        End If
    End Sub
    ''' <summary>
    ''' The drilldown grid is returned for drilldown aggregates and the aggregate grid otherwise;
    ''' selection, highlighting and the filter controller all go through this choice.
    ''' </summary>
    Private Function whichGrid() As C1TrueDBGrid
        If _drill() Is Nothing Then
            Return Me.AggregateResultGrid
        Else
            Return Me.DrilldownResultGrid
        End If
    End Function

#Region "Constructors for lov and drilldown"
    ''' <summary>
    ''' Loads the object behind the handle from the repository and casts it, so a handle to any
    ''' other object type fails the CType here.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal aggHand As RepositoryObjectHandle)
        Me.New(rep, CType(rep.GetObject(aggHand), DataSourceAggregate))
    End Sub

    ''' <summary>
    ''' Chains to the designer constructor first, so the controls exist before the repository and
    ''' aggregate are stored.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal agg As DataSourceAggregate)
        Me.New()
        _rep = rep
        _agg = agg
    End Sub
#End Region

    ''' <summary>
    ''' Order matters here: the helper, the saved row text and the description handler must exist
    ''' before populateForm runs. The menus are built once by setupTabPagesOnInit, before population
    ''' binds any grid.
    ''' </summary>
    Private Sub LOVUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _fh = New FormHelper
        _rowsText = RowCountTextBox.Text
        AddHandler DescToolStripUserControl.DescriptionChanged, AddressOf descriptionChanged

        setupTabPagesOnInit()

        ' Registers this control with the highlight manager under its parent form, so SelectRows
        ' and the other IHighlightRows members can be called from other windows.
        RowHighlightManager.Attach(Me, ParentForm)

        ToolStripHelper.ManageExpandingToolStripItem(Me.DescToolStripUserControl)
        populateForm()
    End Sub

#Region "Repository window management"


#End Region


#End Region ' constructors and initialization

#Region "Form refreshing"


    ''' <summary>
    ''' Runs on Load and again on the UI thread after every execution. It clones the aggregate
    ''' first, so the description toolbar shows the persisted object, while every control reads from
    ''' the working copy.
    ''' </summary>
    Private Sub populateForm()
        Try
            Populating = True
            initialCopyBeforeEdit()

            ' The toolbar is pointed at the persisted object; somethingChanged later swaps it to
            ' _agg on the first user edit.
            DescToolStripUserControl.Object = _persistedAgg
            populateDescriptions()
            populateConnectionDescription()
            populateTupleArea()
            ' Setting Checked raises CheckedChanged, but Populating is True, so somethingChanged
            ' ignores it.
            CountTupleCheckBox.Checked = _agg.PerformCountTuple
            ' The tab pages are rebuilt on every call. Pages added later are selected last, so the
            ' Error page wins over Drilldown, and Drilldown wins over Aggregates. Focus in a page
            ' (the clicked Duplicates option) goes to the tab control first: Mono moves it there
            ' while removing that page, and the tab control's Enter then asks for the page gone.
            If MainTabControl.ContainsFocus Then MainTabControl.Focus()
            MainTabControl.TabPages.Clear()
            MainTabControl.TabPages.Add(DuplicatesTabPage)
            populateCardinalityArea()
            ' Cardinality only applies to plain aggregates, so the page is shown but disabled for
            ' a drilldown.
            DuplicatesTabPage.Enabled = (_drill() Is Nothing)
            ' The results tab appears only once the aggregate holds a result.
            If _agg.AggregateResult IsNot Nothing Then
                MainTabControl.TabPages.Add(AggregateResultsTabPage)
                MainTabControl.SelectedTab = AggregateResultsTabPage
            End If

            If _drill() IsNot Nothing Then
                populateAggregateGrid()
                MainTabControl.TabPages.Add(DrillDownResultsTabPage)
                MainTabControl.SelectedTab = DrillDownResultsTabPage

                If _blobAggMenuItem IsNot Nothing Then
                    _blobAggMenuItem.Parent.MenuItems.Remove(_blobAggMenuItem)
                End If
                ' Whatever DataGridHelper returns is remembered, so the next population can remove
                ' the item again.
                _blobAggMenuItem = DataGridHelper.ConditionallyAddViewBlobSubMenu(Me.AggregateResultGrid, Me.AggregateResultsGridContextMenu.MenuItems)

            End If
            ' Runs on every population, so the lazily created filter controller always points at
            ' the newest working copy and not at the clone made by an earlier call.
            updateFilterController()
            If _agg.ErrorText <> "" Then
                MainTabControl.TabPages.Add(ErrorTabPage)
                populateErrorPage()
                MainTabControl.SelectedTab = ErrorTabPage
            End If

            ' The execution date box is only written for an executed aggregate; otherwise it keeps
            ' whatever text it had.
            If _agg.ExecutionEnd <> Nothing Then
                ExecutionDateTextBox.Text = DateTimeHelper.ToLongDateTimeString(_agg.ExecutionEnd)
            End If
        Finally
            Populating = False
            HasChanges = False
        End Try
    End Sub

    ''' <summary>
    ''' Created in Load; it disables the enabled controls before a worker thread starts and restores
    ''' them afterwards.
    ''' </summary>
    Private _fh As FormHelper
#Region "Form Refreshing"

#Region "Initial population"
    ''' <summary>
    ''' Called once from Load. A second call would add the separator and the helper menu items
    ''' again, because each helper appends to the menus.
    ''' </summary>
    Private Sub setupTabPagesOnInit()


        AggregateResultGrid.Dock = DockStyle.Fill
        ' add blob + stats menu items after default context menu items.
        AggregateResultsGridContextMenu.MenuItems.Add("-")
        setupResultGrid(AggregateResultGrid, AggregateResultsGridContextMenu)

        DrilldownResultGrid.Dock = DockStyle.Fill
        setupResultGrid(DrilldownResultGrid, DrilldownResultGridContextMenu)

        ' Error text is shown in a rich text box that fills the error tab.
        ErrorRichTextBox.Dock = DockStyle.Fill
    End Sub

    ' Run once per grid, before the grid loads: each call adds the menu items again.
    Private Sub setupResultGrid(ByVal dg As C1TrueDBGrid, ByVal gridCm As ContextMenu)
        DataGridHelper.SetupDefaultGrid(dg)
        DataGridHelper.BuildGridDataViewSubMenu(dg, gridCm.MenuItems)
        DataGridHelper.AddNavigateNextSelection(dg, gridCm.MenuItems)

        DataGridQuickStatsHelper.AddQuickStatsMenuItem(dg, gridCm.MenuItems)
    End Sub


    ''' <summary>
    ''' The CType throws when the row source is not an SqlMetaDataExpression. The Catch swallows
    ''' this, and the connection box keeps its previous text.
    ''' </summary>
    Private Sub populateConnectionDescription()
        Try

            Dim source As AnsiMetaDataObject = CType(_agg.RowSource, SqlMetaDataExpression).MetaData
            ConnectionStringTextBox.Text = _agg.DataSource.ToString & " " & source.ToString
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the two bounds back to a radio button. The pair (0,0) selects Any, (1,0) selects
    ''' Duplicate and (0,2) selects Unique. Any other pair, such as greater 2 and less 5, selects
    ''' Range and loads both spinners with 2 and 5.
    ''' </summary>
    Private Sub populateCardinalityArea()
        If _agg.CardinalityGreaterThan = 0 AndAlso _
           _agg.CardinalityLessThan = 0 Then
            CardinalityAnyRadioButton.Checked = True
        ElseIf _agg.CardinalityGreaterThan = 1 AndAlso _
          _agg.CardinalityLessThan = 0 Then
            CardinalityDuplicateRadioButton.Checked = True
        ElseIf _agg.CardinalityGreaterThan = 0 AndAlso _
         _agg.CardinalityLessThan = 2 Then
            CardinalityUniqueRadioButton.Checked = True
        Else
            CardinalityRangeRadioButton.Checked = True
            CardinalityGreaterNumericUpDown.Value = CInt(_agg.CardinalityGreaterThan)
            CardinalityLessNumericUpDown.Value = CInt(_agg.CardinalityLessThan)
        End If
    End Sub

    ''' <summary>
    ''' This is the inverse of populateCardinalityArea. Each preset button writes its fixed pair,
    ''' and Range copies the two spinner values. Only one radio button in the group can be checked,
    ''' so one branch wins.
    ''' </summary>
    Private Sub populateAggregateCardinality()
        If Me.CardinalityAnyRadioButton.Checked Then
            _agg.CardinalityGreaterThan = 0
            _agg.CardinalityLessThan = 0
        End If
        If Me.CardinalityUniqueRadioButton.Checked Then
            _agg.CardinalityGreaterThan = 0
            _agg.CardinalityLessThan = 2
        End If
        If Me.CardinalityDuplicateRadioButton.Checked Then
            _agg.CardinalityGreaterThan = 1
            _agg.CardinalityLessThan = 0
        End If
        If Me.CardinalityRangeRadioButton.Checked Then
            _agg.CardinalityGreaterThan = Me.CardinalityGreaterNumericUpDown.Value
            _agg.CardinalityLessThan = Me.CardinalityLessNumericUpDown.Value
        End If
    End Sub

#End Region ' Inital population

#Region "Repeat populating"

    ''' <summary>
    ''' Copies the edited description from the toolbar's object into the working copy only when it
    ''' differs, then retitles the control.
    ''' </summary>
    Private Sub descriptionChanged(ByVal sender As Object, ByVal e As Replay.RepositoryObjectDescriptionChangeEventArgs)
        If _agg.Description <> e.Object.Description Then
            _agg.Description = e.Object.Description
        End If
        populateDescriptions()
    End Sub

    ''' <summary>
    ''' The control's Text follows the working copy's description.
    ''' </summary>
    Private Sub populateDescriptions()
        Me.Text = _agg.Description
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from _agg.Groupings in order, so list index i always matches
    ''' grouping index i, which WrapGroupings relies on. EndUpdate sits in Finally so the list
    ''' repaints even when an item fails.
    ''' </summary>
    Private Sub populateTupleArea()
        Dim exp As SqlExpression
        Dim lvi As ListViewItem
        Try
            ' tuple's in a lov are all column names
            TupleListView.BeginUpdate()
            TupleListView.Items.Clear()
            For Each exp In _agg.Groupings
                lvi = New ListViewItem
                populateTupleListviewItem(lvi, exp)
                TupleListView.Items.Add(lvi)
            Next
            ListViewHelper.SetColumnWidths(TupleListView)

            ' Groupings and the count option are fixed for a drilldown, so both controls are
            ' disabled in that mode.
            TupleListView.Enabled = (_drill() Is Nothing)
            CountTupleCheckBox.Enabled = (_drill() Is Nothing)

        Catch Exception As Exception

        Finally
            TupleListView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The expression object is kept in Tag so that deleteTuple and WrapGroupings can find the
    ''' grouping an item shows.
    ''' </summary>
    Private Sub populateTupleListviewItem(ByVal lvi As ListViewItem, ByVal exp As SqlExpression)
        lvi.Tag = exp
        lvi.ImageIndex = 0
        lvi.Text = exp.ToString
    End Sub

    ''' <summary>
    ''' Binds the aggregate grid to the result table; the drilldown menu item is enabled only on a
    ''' plain aggregate, so a drilldown cannot be drilled again from here.
    ''' </summary>
    Private Sub populateAggregateGrid()
        ' Hook up the ds to the dg
        Try

            AggregateResultGrid.DataSource = _agg.AggregateResult
            DataGridHelper.SetupDefaultAppearance(AggregateResultGrid)
            AggregateResultDrilldownMenuItem.Enabled = (_drill() Is Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateErrorPage()
        Try

            ErrorRichTextBox.Text = _agg.ErrorText
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Repeat Populating

#Region "Menu Launchers"

    ''' <summary>
    ''' The chart is opened on the handle of the persisted, executed aggregate and not on the
    ''' working copy; if none exists yet, the exception is swallowed and no chart opens.
    ''' </summary>
    Private Sub launchChart()
        Try

            Dim cf As New DatasetChartForm(_agg.Repository, _preCloneAgg.CreateHandle)
            cf.MdiParent = ParentForm.MdiParent
            cf.Show()
        Catch Exception As Exception

        End Try
    End Sub

#End Region


#End Region ' Form refreshing

#Region "Executions"
    ''' <summary>
    ''' Only a plain aggregate takes cardinality and count settings from the controls; a drilldown
    ''' runs with the settings it already has. The old persisted object is captured before the
    ''' thread starts, and StateChanging is raised as soon as the thread has been launched, without
    ''' waiting for it to finish.
    ''' </summary>
    Public Sub Execute()
        Try
            If _drill() Is Nothing Then
                populateAggregateCardinality()
                _agg.PerformCountTuple = CountTupleCheckBox.Checked
            End If
            Dim old As DataSourceAggregate = _persistedAgg
            executeInWorkerThread()
            RaiseIVisualPropertyMementoChangeArgs(old, _agg)
        Catch Exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Controls are disabled before the thread starts and are only re-enabled by workerThreadEnd on
    ''' the UI thread.
    ''' </summary>
    Private Sub executeInWorkerThread()
        Try

            _fh.DisableEnabledControls(Me)
            Dim wt As New Threading.Thread(AddressOf workerThreadStart)
            wt.Start()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. The Finally always queues workerThreadEnd, even when Execute throws,
    ''' so the disabled controls are restored in every case; InvokeUnlessClosed skips the call once
    ''' the form has closed.
    ''' </summary>
    Private Sub workerThreadStart()
        Try
            _agg.Execute()
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            FormHelper.InvokeUnlessClosed(Me, New Threading.ThreadStart(AddressOf workerThreadEnd))
        End Try
    End Sub

    ''' <summary>
    ''' Restores the controls, persists the executed aggregate, then repopulates. Repopulating makes
    ''' that persisted object _persistedAgg and puts a new clone into _agg.
    ''' </summary>
    Private Sub workerThreadEnd()
        Try
            _fh.ReEnableDisableControls()
            _agg.Persist()
            populateForm()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The metadata is passed only when the row source is a metadata expression; otherwise the
    ''' browser opens on the data source alone with Nothing.
    ''' </summary>
    Private Sub BrowseDataSource()
        Try
            Dim meta As AnsiMetaDataObject = Nothing
            If TypeOf _agg.RowSource Is SqlMetaDataExpression Then
                meta = CType(_agg.RowSource, SqlMetaDataExpression).MetaData
            End If
            EditorFormFactory.OpenDataSourceBrowser(_agg.DataSource, meta)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+V pastes from the clipboard through the same path as a drag-drop, and Delete removes
    ''' the selected grouping.
    ''' </summary>
    Private Sub TupleListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TupleListView.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.V Then
            TupleListViewPasteDrop(Clipboard.GetDataObject)
        ElseIf e.KeyCode = Keys.Delete Then
            deleteTuple()
        End If
    End Sub


    Private Sub DeleteTupleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteTupleMenuItem.Click
        deleteTuple()
    End Sub

    ''' <summary>
    ''' Removes the first selected grouping by the expression kept in its Tag. With no selection,
    ''' SelectedItems(0) throws and the Catch swallows it, so nothing is removed. somethingChanged
    ''' has already run by then.
    ''' </summary>
    Private Sub deleteTuple()
        Try
            somethingChanged()
            Dim lvi As ListViewItem = TupleListView.SelectedItems(0)
            Dim exp As SqlExpression = CType(lvi.Tag, SqlExpression)
            _agg.Groupings.Remove(exp)
            populateTupleArea()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while populateForm is filling the controls. On a user edit the toolbar is switched
    ''' from the persisted object to the working copy, so later description edits land on the object
    ''' that will be executed.
    ''' </summary>
    Private Sub somethingChanged()
        If Populating Then
            Exit Sub
        End If
        HasChanges = True
        If DescToolStripUserControl.Object IsNot _agg Then
            DescToolStripUserControl.Object = _agg
        End If
    End Sub

    Private Sub CountTupleCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountTupleCheckBox.CheckedChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityUniqueRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityUniqueRadioButton.CheckedChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityDuplicateRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityDuplicateRadioButton.CheckedChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityRangeRadioButton.CheckedChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityAnyRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityAnyRadioButton.CheckedChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityGreaterNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityGreaterNumericUpDown.ValueChanged
        somethingChanged()
    End Sub

    Private Sub CardinalityLessNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardinalityLessNumericUpDown.ValueChanged
        somethingChanged()
    End Sub

    ''' <summary>
    ''' The drop effect is set only for column-level metadata; for anything else it stays at its
    ''' default, and the list refuses the drop.
    ''' </summary>
    Private Sub TupleListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TupleListView.DragEnter
        Try

            If e.Data.GetDataPresent(GetType(AnsiMetaDataObject)) Then
                Dim meta As AnsiMetaDataObject = CType(e.Data.GetData(GetType(AnsiMetaDataObject)), AnsiMetaDataObject)
                If meta.ObjectType = AnsiMetaDataObject.Level.Column Then
                    e.Effect = DragDropEffects.All
                End If
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub TupleListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TupleListView.DragDrop
        Try
            TupleListViewPasteDrop(e.Data)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by paste and drop, so it checks the data again even though DragEnter already checked
    ''' a drop. A column is accepted only when its Object equals the row source's Object. The row
    ''' source metadata is cloned before the column is merged into it, so the row source itself is
    ''' left unchanged. Columns from other objects are logged as a warning.
    ''' </summary>
    Private Sub TupleListViewPasteDrop(ByVal dataObj As IDataObject)
        Try
            somethingChanged()
            If dataObj.GetDataPresent(GetType(AnsiMetaDataObject)) Then
                Dim meta As AnsiMetaDataObject = CType(dataObj.GetData(GetType(AnsiMetaDataObject)), AnsiMetaDataObject)
                If meta.ObjectType = AnsiMetaDataObject.Level.Column AndAlso TypeOf _agg.RowSource Is SqlMetaDataExpression Then
                    Dim source As AnsiMetaDataObject = CType(_agg.RowSource, SqlMetaDataExpression).MetaData
                    If source.Object = meta.Object Then
                        source = CType(source.Clone(), AnsiMetaDataObject)
                        source.Merge(meta, AnsiMetaDataObject.Level.Column)
                        _agg.Groupings.Add(New Replay.SqlMetaDataExpression(source))
                        populateTupleArea()
                    Else
                        TraceLog.Log(Replay.TraceLog.TraceEntry.Warning, TraceLog.TraceDetailLevel.Brief, "Dropped object is not a valid column for this row source")
                    End If
                End If
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub AggregateResultDrilldownMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AggregateResultDrilldownMenuItem.Click
        DrillDownInNewWindow()
    End Sub

    ''' <summary>
    ''' Drills into the rows selected in the aggregate grid; with none selected it does nothing. For
    ''' an aggregate described as "Sales", the new drilldown is named "Drill into Sales". Execution
    ''' runs on its own thread so the UI stays responsive.
    ''' </summary>
    Private Sub DrillDownInNewWindow()
        Try
            Dim rows As DataRowSelection = DataGridHelper.GetSelectedDataRows(AggregateResultGrid)
            If rows.Count = 0 Then
                Exit Sub
            End If
            Dim d As DataSourceAggregateDrilldown = _agg.CreateDrilldown("Drill into " & _agg.Description, rows)

            ' Launch new thread to do drilldown in
            Dim wt As New Threading.Thread(AddressOf DrillInNewThreadExecute)
            wt.Start(d)

        Catch Exception As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Executes and persists the drilldown off the UI thread. If the cast or execution fails, d may
    ''' be Nothing or unexecuted when it is handed back.
    ''' </summary>
    Private Sub DrillInNewThreadExecute(ByVal o As Object)
        Dim d As DataSourceAggregateDrilldown = Nothing
        Try
            d = CType(o, DataSourceAggregateDrilldown)
            d.Execute()
            d.Persist()
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            ' Always call back into UI thread to open the drilldown
            FormHelper.InvokeUnlessClosed(Me, New DrillInNewThreadCompleteDelegate(AddressOf DrillInNewThreadComplete), New Object() {d})
        End Try
    End Sub

    ''' <summary>
    ''' Opens the standard editor for the drilldown on the UI thread; any failure is swallowed, so
    ''' no window appears.
    ''' </summary>
    Private Sub DrillInNewThreadComplete(ByVal drill As DataSourceAggregateDrilldown)
        Try

            Dim f As Form = EditorFormFactory.OpenDefaultEditor(drill)
        Catch Exception As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For each selected list index, one NestedSqlExpression layer is removed first, so a new
    ''' function replaces an existing wrapper rather than nesting inside it. The grouping at the
    ''' same index is then replaced by the delegate's result. Only metadata expressions are
    ''' rewrapped; others are left as they are.
    ''' </summary>
    Private Sub WrapGroupings(ByVal wrapper As WrapMetadataExpressionDelegate)
        Try
            For Each i As Integer In TupleListView.SelectedIndices
                Dim lvi As ListViewItem = CType(TupleListView.Items(i), ListViewItem)
                Dim exp As SqlExpression = CType(lvi.Tag, SqlExpression)
                If TypeOf exp Is NestedSqlExpression Then
                    exp = CType(exp, NestedSqlExpression).InnerExpression
                End If
                If TypeOf exp Is SqlMetaDataExpression Then
                    Dim meta As SqlMetaDataExpression = CType(exp, SqlMetaDataExpression)
                    _agg.Groupings.Item(i) = wrapper.Invoke(meta)
                End If
                populateTupleArea()
            Next
        Catch Exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A right-click is handed to the helper before the context menu opens, so the menu acts on the
    ''' item under the mouse.
    ''' </summary>
    Private Sub TupleListView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TupleListView.MouseDown
        If e.Button = MouseButtons.Right Then
            ListViewHelper.ListViewMouseDownRightClick(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' AddNullFunction returns the bare column, so after the unwrapping in WrapGroupings this
    ''' removes an existing function.
    ''' </summary>
    Private Sub TupleClearFunctionMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TupleClearFunctionMenuItem.Click
        WrapGroupings(AddressOf AddNullFunction)
    End Sub

    Private Sub TupleAsciiPatternMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TupleAsciiPatternMenuItem.Click
        Try
            WrapGroupings(AddressOf AddAsciiPatternFunction)

        Catch Exception As Exception

        End Try
    End Sub

    Private Sub TupleToUpperMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TupleToUpperMenuItem.Click
        Try
            WrapGroupings(AddressOf AddToUpperFunction)

        Catch Exception As Exception

        End Try
    End Sub

    Private Sub TupleToLowerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TupleToLowerMenuItem.Click
        Try
            WrapGroupings(AddressOf AddToLowerFunction)

        Catch Exception As Exception

        End Try
    End Sub

    Private Sub TupleTrimWhitespaceMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TupleTrimWhitespaceMenuItem.Click
        Try
            WrapGroupings(AddressOf AddTrimWhitespaceFunction)

        Catch Exception As Exception

        End Try
    End Sub

    Private Function AddAsciiPatternFunction(ByVal exp As SqlMetaDataExpression) As SqlExpression
        Return New AsciiPatternSqlExpression(exp)
    End Function
    Private Function AddToUpperFunction(ByVal exp As SqlMetaDataExpression) As SqlExpression
        Return New StringToUpperSqlExpression(exp)
    End Function

    Private Function AddToLowerFunction(ByVal exp As SqlMetaDataExpression) As SqlExpression
        Return New StringToLowerSqlExpression(exp)
    End Function

    Private Function AddTrimWhitespaceFunction(ByVal exp As SqlMetaDataExpression) As SqlExpression
        Return New StringTrimSqlExpression(exp)
    End Function

    ''' <summary>
    ''' Returns its input unchanged; used to clear functions.
    ''' </summary>
    Private Function AddNullFunction(ByVal exp As SqlMetaDataExpression) As SqlExpression
        Return exp
    End Function


    Private Sub AggregateResultGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AggregateResultGrid.Click
        Return
    End Sub

    ''' <summary>
    ''' Enter drills into the selected rows, the same as the drilldown menu item.
    ''' </summary>
    Private Sub AggregateResultGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AggregateResultGrid.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then
                DrillDownInNewWindow()
            End If
        Catch Exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the grid that matches the current mode broadcasts its selection: the aggregate grid for
    ''' a plain aggregate, the drilldown grid for a drilldown. The selection is then sent to other
    ''' windows under the persisted aggregate's identifier.
    ''' </summary>
    Private Sub Grid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles DrilldownResultGrid.SelChange, AggregateResultGrid.SelChange

        Try
            If _drill() Is Nothing AndAlso sender Is AggregateResultGrid Then

            ElseIf _drill() IsNot Nothing AndAlso sender Is DrilldownResultGrid Then
            Else
                Exit Sub
            End If
            RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(_persistedAgg.Identifier, DataGridHelper.GetSelectedDataRowIndicies(whichGrid)))

        Catch Exception As Exception

        End Try

    End Sub

#End Region
#Region "Menu Launchers"

#Region "Filter"


#End Region ' Filter


#End Region 'Menu Launchers

#Region "Interface Implementation"
    Public Event RowsSelected(ByVal sender As Object, ByVal rowsselectedeventargs As Replay.RowSelectionEventArgs) Implements Replay.IRowSelected.RowsSelected

    ''' <summary>
    ''' Selections broadcast for other aggregates are ignored; only an identifier equal to the
    ''' persisted aggregate's is applied to the active grid.
    ''' </summary>
    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements Replay.IHighlightRows.SelectRows
        Try
            If _persistedAgg.Identifier <> Identifier Then
                Exit Sub
            End If
            DataGridHelper.IHighlightRowsSelectRows(Me.whichGrid, indices, retainSelection)
        Catch Exception As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Acts on whichever grid whichGrid picks for the current mode.
    ''' </summary>
    Public Sub ClearSelection() Implements Replay.IHighlightRows.ClearSelection
        Me.whichGrid.SelectedRows.Clear()
    End Sub


    Public Sub NavigateToFirstSelection() Implements Replay.IHighlightRows.NavigateToFirstSelection
        DataGridHelper.NavigateToFirstSelectedRow(whichGrid)
    End Sub

    Dim _setState As LOVCommandControlVisualPropertyMemento
    ''' <summary>
    ''' The getter builds a new memento from the persisted aggregate's identifier and returns
    ''' Nothing before any executed aggregate exists. The setter keeps only mementos of the LOV type
    ''' and ignores any other.
    ''' </summary>
    Public Property State() As Replay.SetMemento Implements Replay.IVisualPropertyMemento.State
        Get
            If _persistedAgg IsNot Nothing Then
                Dim lovcm As New LOVCommandControlVisualPropertyMemento(_persistedAgg.Identifier)
                Return lovcm
            End If
            Return Nothing
        End Get
        Set(ByVal Value As Replay.SetMemento)
            If TypeOf Value Is LOVCommandControlVisualPropertyMemento Then
                Dim lovcm As LOVCommandControlVisualPropertyMemento = CType(Value, LOVCommandControlVisualPropertyMemento)
                _setState = lovcm
            End If
        End Set
    End Property

    Public Event StateChanging(ByVal sender As Object, ByVal IVisualPropertyMementoChangeArgs As Replay.IVisualPropertyMementoChangeArgs) Implements Replay.IVisualPropertyMemento.StateChanging
    ''' <summary>
    ''' Reports that the control moved from the old persisted object to the new working copy, so
    ''' listeners can update whatever they hold for this control.
    ''' </summary>
    Private Sub RaiseIVisualPropertyMementoChangeArgs(ByVal oldObject As Replay.RepositoryObject, ByVal newObject As Replay.RepositoryObject)
        Dim args As IVisualPropertyMementoChangeArgs = New IVisualPropertyMementoChangeArgs(oldObject, newObject)
        RaiseEvent StateChanging(Me, args)
    End Sub

#End Region

#Region "Filter"

    Private _filterController As RuleTreeGridController
    ''' <summary>
    ''' Created on first use with the working copy and the grid active at that moment; the rebind
    ''' handler is attached only then, so it is never attached twice.
    ''' </summary>
    Private ReadOnly Property FilterController() As RuleTreeGridController
        Get
            If _filterController Is Nothing Then
                _filterController = New RuleTreeGridController(_agg, whichGrid)
                AddHandler _filterController.GridRebind, AddressOf FilterGridReBind
            End If
            Return _filterController
        End Get

    End Property
    Private Sub startFilterController()
        Try
            FilterController.LaunchDataViewFilterWindow(Me.ParentForm)
        Catch Exception As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reading FilterController here creates the controller on the first population if none exists
    ''' yet.
    ''' </summary>
    Private Sub updateFilterController()
        FilterController.SourceObject = _agg
    End Sub

    ''' <summary>
    ''' Called after the filter controller rebinds the grid. It shows the new row count and replaces
    ''' the previous blob submenu with one built for the rebound grid.
    ''' </summary>
    Private Sub FilterGridReBind()
        Try

            RowCountTextBox.Text = _filterController.RowCountText
            If Me._filteredGridBlobMenuItem IsNot Nothing Then
                _filteredGridBlobMenuItem.Parent.MenuItems.Remove(_filteredGridBlobMenuItem)
            End If
            _filteredGridBlobMenuItem = DataGridHelper.ConditionallyAddViewBlobSubMenu(whichGrid, whichGrid.ContextMenu.MenuItems)

        Catch Exception As Exception

        End Try
    End Sub

#End Region ' Filtering

#Region "Menu Actions"
    ''' <summary>
    ''' Signature shared by the grouping wrappers, so WrapGroupings can apply any of them by the
    ''' same loop.
    ''' </summary>
    Private Delegate Function WrapMetadataExpressionDelegate(ByVal exp As SqlMetaDataExpression) As SqlExpression
    ''' <summary>
    ''' Lets the drilldown thread pass the finished drilldown to the UI thread through
    ''' InvokeUnlessClosed with an object array.
    ''' </summary>
    Private Delegate Sub DrillInNewThreadCompleteDelegate(ByVal drill As DataSourceAggregateDrilldown)

#End Region


    Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripButton.Click
        Execute()
    End Sub

    Private Sub BrowseDataSourceToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseDataSourceToolStripButton1.Click
        BrowseDataSource()
    End Sub

    Private Sub FilterToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterToolStripButton.Click
        startFilterController()
    End Sub


    Private Sub ChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChartToolStripButton.Click
        launchChart()
    End Sub

    ''' <summary>
    ''' Measures grid menu: select adds the current row or column to the selection, clear empties
    ''' the row or column selection.
    ''' </summary>
    Private Sub SimpleAggMenuItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleAggSelectRowMenuItem.Click, SimpleAggSelectColumnMenuItem.Click, SimpleAggClearRowMenuItem.Click, SimpleAggClearColumnMenuItem.Click
        If sender Is SimpleAggSelectRowMenuItem Then SimpleAggGrid.SelectedRows.Add(SimpleAggGrid.Row)
        ' The current display column index is resolved through the first split to its data column,
        ' because SelectedCols holds data columns.
        If sender Is SimpleAggSelectColumnMenuItem Then SimpleAggGrid.SelectedCols.Add(SimpleAggGrid.Splits(0).DisplayColumns(SimpleAggGrid.Col).DataColumn)
        If sender Is SimpleAggClearRowMenuItem Then SimpleAggGrid.SelectedRows.Clear()
        If sender Is SimpleAggClearColumnMenuItem Then SimpleAggGrid.SelectedCols.Clear()
    End Sub

#End Region


End Class
