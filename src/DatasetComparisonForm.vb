' Provides a window for setting up and running a comparison of two repository datasets: picking a
' left and a right source by drag and drop, editing the list of row comparison criteria, and
' showing the outcome as a four-region Venn diagram whose regions open result sets. Two references
' are kept: _origComp is the object whose results are shown, and _comp is the one being edited,
' which becomes a clone once a comparison has run. Execute runs on a background thread while a
' timer repaints the diagram with live counts. When the thread ends, wakeUp re-enables the
' controls and populateForm rebuilds the form from the executed object. One mapping editor is
' created per criterion on first selection and cached until the list is rebuilt.
#Region "Imports"

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

#End Region

Public Class DatasetComparisonForm
    Inherits System.Windows.Forms.Form
    Implements IVisualPropertyMemento

#Region "Private Members"

    'private variables within this class are accessed as follows:
    '  instance members with properties..
    '  if the member has a property then always use it to set a value and, whenever possible, to read the value
    '  otherwise directly access the member

    'instances
    Private _comp As DatasetComparison
    ''' <summary>
    ''' Holds the comparison whose description, highlighting, Venn counts and result sets are
    ''' displayed. Before any execution it is the same object as _comp; after one, populateForm
    ''' points it at the executed object and gives _comp a clone.
    ''' </summary>
    Private _origComp As DatasetComparison
    ''' <summary>
    ''' Repository used to load the source tables behind each RepositoryObjectHandle, via GetObject
    ''' cast to IRepositoryObjectResult.
    ''' </summary>
    Private _rep As Repository
    ''' <summary>
    ''' Created in Load. Execute uses it to disable the enabled controls, and wakeUp uses it to
    ''' restore them, so the two calls must stay paired.
    ''' </summary>
    Private _fh As FormHelper

    ''' <summary>
    ''' Obtained for _origComp in populateForm. It is detached before being replaced and again when
    ''' the form closes.
    ''' </summary>
    Private _highligher As DatasetComparisonHighlightManager

    'flags
    Private HasChanges As Boolean

    'Owned Forms
    'Non-modal forms that are owned by this form, that will close when this form closes

    'Source editors opened by this from
    Private _initResult As Integer = -1
    ''' <summary>
    ''' Owned source editor forms, with the object each is linked to, at index 0 for left and 1 for
    ''' right, matching zeroForLeft.
    ''' </summary>
    Private _ownedSources(1) As System.Windows.Forms.Form
    Private _ownedSourceRowLink(1) As Object

    ''' <summary>
    ''' Owned result editor forms, with their linked objects, one slot for each of the four result
    ''' sets.
    ''' </summary>
    Private _ownedResults(3) As System.Windows.Forms.Form
    Private _ownedResultsRowLink(3) As Object

    'Forms used to combined results and turn seperate result wondows into one tab
    Private _combinedForm As System.Windows.Forms.Form

    'functionality for handleing mappings
    Private _mappingControls As New Dictionary(Of DataRowComparison, ComparisonMappingUserControl)
    ''' <summary>
    ''' The mapping editor made visible by the last single selection. SelectedIndexChanged hides it
    ''' when another editor takes its place.
    ''' </summary>
    Private _lastUc As ComparisonMappingUserControl = Nothing

#End Region

#Region "Init"
    
    ''' <summary>
    ''' Used by the designer. The other constructors chain to it so InitializeComponent always runs
    ''' before any field is set.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' A form built this way has no comparison yet, so populateForm creates a fresh
    ''' DatasetComparison for rep.
    ''' </summary>
    Public Sub New(ByVal rep As Repository)

        Me.New()

        _rep = rep

    End Sub

    Public Sub New(ByVal rep As Repository, ByVal diff As DatasetComparison)

        Me.New(rep)
        _comp = diff

    End Sub

    ''' <summary>
    ''' initResultDisplay is stored as its integer value. The Shown handler opens that result set
    ''' once the form is on screen, with -1 meaning none.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal diff As DatasetComparison, ByVal initResultDisplay As DatasetComparison.ResultSet)

        Me.New(rep, diff)
        _initResult = initResultDisplay

    End Sub

#End Region

#Region "Form-level events"

    Private Sub DatasetComparisonForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try

            ' FormHelper must exist before populateForm and before Execute, which calls
            ' DisableEnabledControls on it.
            _fh = New FormHelper()
            populateForm()

        Catch ex As Exception
            ' Implementors of your error framework to use here.
            TraceLog.Log(ex)
        End Try
    End Sub


    Private Sub DatasetComparisonForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try

            ' Runs after Load has set _origComp, which launchResultOwnedForm reads to fetch the
            ' result object.
            If _initResult <> -1 Then
                launchResultOwnedForm(CType(_initResult, DatasetComparison.ResultSet))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The the controls on the form with a DatasetDiff object.
    ''' </summary>

    Private Sub populateForm()

        Try

            ' Neither the repository-only constructor nor the parameterless one supplies a
            ' comparison, so one is created here.
            If _comp Is Nothing Then
                ' Create a fresh instance of DataDiff
                _comp = New DatasetComparison(_rep)
            End If
            ' Comparing with Nothing compares with the type's default value, so a recorded end
            ' means this comparison has already run. It is then kept as _origComp for display, and
            ' later edits go to a clone so the shown results stay intact until the next execution.
            If _comp.Progress.ExecutionEnd > Nothing Then
                _origComp = _comp
                _comp = CType(_comp.Clone(), DatasetComparison)
            Else
                _origComp = _comp
            End If

            ' The description control first shows the displayed comparison. SomethingChanged
            ' switches it to _comp on the first edit.
            DescUserControl.Object = _origComp

            redrawForm()

            ' A comparison that has not run has no results, so the results tab is taken off.
            ' ExecuteToolStripButton_Click puts it back.
            If _origComp.Progress.ExecutionEnd > Nothing Then

                BottomTabControl.SelectedTab = ResultsTabPage
                drawVennDiagram()

            Else

                BottomTabControl.TabPages.Remove(ResultsTabPage)

            End If


            If Not _highligher Is Nothing Then
                _highligher.Detach()
            End If
            _highligher = DatasetComparisonHighlightManager.GetInstance(_origComp)

        Catch ex As Exception

        Finally
            ' Runs in Finally so that any repopulation, including the one after an execution,
            ' leaves the form marked unchanged.
            HasChanges = False
        End Try
    End Sub

    ''' <summary>
    ''' Called by every edit path: source drops, adding or deleting criteria, mapping changes and
    ''' generating mappings. It flags the form as changed and moves the description control onto the
    ''' editable copy, which differs from _origComp once a run has happened.
    ''' </summary>
    Private Sub SomethingChanged()
        HasChanges = True
        If DescUserControl.Object IsNot _comp Then
            DescUserControl.Object = _comp
        End If
    End Sub

    Private Sub DatasetComparisonForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            _highligher.Detach()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Redrawing UI"

    Private Sub redrawForm()

        Try

            resizeSourcePanels()

            ' The title comes from _comp, so after an execution it shows the clone's description.
            Text = _comp.Description

            populateSourceDesc(0, _comp.SourceLeft)
            populateSourceDesc(1, _comp.SourceRight)

            ' Each column list is filled only when that side has a source. A side with no source
            ' keeps whatever it showed before.
            If _comp.SourceLeft IsNot Nothing Then populateColumnListView(LeftColumnsListView, _comp.SourceLeft)
            If _comp.SourceRight IsNot Nothing Then populateColumnListView(RightColumnsListView, _comp.SourceRight)

            'prep this user control
            PopulateComparisonList()

            ' The toolbar toggle mirrors the model here. Execute copies it back into
            ' _comp.IgnoreDuplicates just before running.
            IgnoreDuplicatesToolStripButton.Checked = _comp.IgnoreDuplicates
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' zeroForLeft equal to 0 selects the left text box, and any other value selects the right one.
    ''' A missing handle leaves the box empty.
    ''' </summary>
    Private Sub populateSourceDesc(ByVal zeroForLeft As Integer, ByVal hand As RepositoryObjectHandle)

        Dim s As String = Nothing
        If hand IsNot Nothing Then
            s = hand.Description
        End If
        If zeroForLeft = 0 Then
            SourceLeftDescTextBox.Text = s
        Else
            SourceRightDescTextBox.Text = s
        End If

    End Sub

    Private Sub populateSourceGrid(ByVal g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal handle As RepositoryObjectHandle)

        Try
            ' If the object cannot be loaded or cast, the exception is logged and the grid is
            ' unbound.
            g.DataSource = CType(_rep.GetObject(handle), IRepositoryObjectResult).Result
        Catch ex As Exception
            TraceLog.Log(ex)
            g.DataSource = Nothing
        End Try

    End Sub
    
    Private Sub DescUserControl_DescriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs) Handles DescUserControl.DescriptionChanged
        Text = e.Object.Description
    End Sub

#End Region

#Region "Execute"
    ''' <summary>
    ''' Order matters here. The option is copied into the model, the results tab is shown, the
    ''' controls are locked and StateChanging is raised. Only then do the worker thread and the
    ''' progress timer start, so the Paint handler reads _comp.Progress while the run is in
    ''' progress.
    ''' </summary>
    Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripButton.Click
        Try

            _comp.IgnoreDuplicates = IgnoreDuplicatesToolStripButton.Checked

            If Not BottomTabControl.TabPages.Contains(ResultsTabPage) Then
                BottomTabControl.TabPages.Add(ResultsTabPage)
            End If
            BottomTabControl.SelectedTab = ResultsTabPage

            _fh.DisableEnabledControls(Me)

            ' Sends old and new objects. Before any earlier run these are the same instance, and
            ' after one they are the executed object and its clone.
            RaiseIVisualPropertyMementoChangeArgs(_origComp, _comp)

            Dim ts As New System.Threading.Thread(AddressOf backGroundDiff)
            ts.Start()
            ProgressTimer.Start()

        Catch ex As Exception

            TraceLog.Log(ex)

        End Try
    End Sub

    Private Sub backGroundDiff()
        Try
            _comp.Execute()
        Catch ex As Exception
            TraceLog.Log(ex)

        Finally
            ' Placed in Finally so wakeUp is requested whether Execute finished or threw. Without
            ' it the controls would stay disabled and the timer would keep running.
            FormHelper.InvokeUnlessClosed(Me, New System.Threading.ThreadStart(AddressOf wakeUp))
        End Try
    End Sub

    ''' <summary>
    ''' Stopping the timer first makes the Paint handler go back to reading _origComp.Progress.
    ''' populateForm sits in Finally so the form is rebuilt even if re-enabling fails. Because _comp
    ''' has now run, populateForm makes it the new _origComp and clones it for further edits.
    ''' </summary>
    Private Sub wakeUp()
        Try
            ProgressTimer.Stop()
            _fh.ReEnableDisableControls()
        Catch ex As Exception
        Finally
            populateForm()
        End Try
    End Sub


    ''' <summary>
    ''' Each tick forces a repaint so the Venn labels show the running comparison's current counts.
    ''' </summary>
    Private Sub ProgressTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressTimer.Tick
        Try
            drawVennDiagram()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub LeftSourceLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LeftSourceLinkLabel.LinkClicked
        openSourceEditor(0)
    End Sub


    Private Sub RightSourceLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles RightSourceLinkLabel.LinkClicked
        openSourceEditor(1)
    End Sub

    Private Sub openSourceEditor(ByVal zeroForLeft As Integer)
        Try
            ' Sources is indexed with the same 0 for left, 1 for right convention as
            ' populateSourceDesc.
            Replay.EditorFormFactory.OpenDefaultEditor(_comp.Repository, _comp.Sources(zeroForLeft))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub launchResultOwnedForm(ByVal res As DatasetComparison.ResultSet)
        Try
            ' Result objects always come from _origComp, the executed comparison, not from the
            ' editable clone.
            EditorFormFactory.OpenDefaultEditor(_origComp.ResultObject(res))
        Catch ex As Exception
            TraceLog.Log(ex, "Error opening result set")
        End Try
    End Sub

    ''' <summary>
    ''' Each of these four handlers opens one of the four result sets through launchResultOwnedForm.
    ''' </summary>
    Private Sub ShowResultLeftButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            launchResultOwnedForm(DatasetComparison.ResultSet.Left)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowResultLeftInnerButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            launchResultOwnedForm(DatasetComparison.ResultSet.LeftInner)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowResultRightInnerButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            launchResultOwnedForm(DatasetComparison.ResultSet.RightInner)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowResultRightButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            launchResultOwnedForm(DatasetComparison.ResultSet.Right)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Column List Drag and Drop"

    ''' <summary>
    ''' Pulls the dragged repository handles out of the drag data. The DragEnter handler checks
    ''' their presence before calling it.
    ''' </summary>
    Private Function getDataObject(ByVal idata As IDataObject) As RepositoryObjectHandleCollection
        Return CType(idata.GetData(GetType(RepositoryObjectHandleCollection)), RepositoryObjectHandleCollection)
    End Function

    Private Sub SourceDescTextBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles SourceLeftDescTextBox.DragEnter, SourceRightDescTextBox.DragEnter, RightColumnsListView.DragEnter, LeftColumnsListView.DragEnter
        ' A drop is allowed only for exactly one repository handle. For anything else the effect
        ' stays unchanged, so dropping is not offered.
        If e.Data.GetDataPresent(GetType(RepositoryObjectHandleCollection)) AndAlso getDataObject(e.Data).Count = 1 Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub


    ''' <summary>
    ''' Dropping on either the left text box or the left column list replaces the left source.
    ''' redrawForm then reloads the column list and rebuilds the criteria list and their editors.
    ''' </summary>
    Private Sub SourceLeftDescTextBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles SourceLeftDescTextBox.DragDrop, LeftColumnsListView.DragDrop
        Try

            ' Element 0 is the single handle that DragEnter required.
            Dim handle As RepositoryObjectHandle = getDataObject(e.Data)(0)
            _comp.SourceLeft = handle

            SomethingChanged()

            redrawForm()

        Catch ex As Exception

            TraceLog.Log(ex)

        End Try
    End Sub


    Private Sub SourceRightDescTextBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles SourceRightDescTextBox.DragDrop, RightColumnsListView.DragDrop
        Try

            Dim handle As RepositoryObjectHandle = getDataObject(e.Data)(0)
            _comp.SourceRight = handle

            SomethingChanged()

            redrawForm()

        Catch ex As Exception

            TraceLog.Log(ex)

        End Try
    End Sub

    Private Sub populateColumnListView(ByVal lv As ListView, ByVal hand As RepositoryObjectHandle)
        ' Loads the source's table from the repository. A failed load or cast throws out to the
        ' caller, where redrawForm's handler catches it.
        populateColumnListView(lv, CType(_rep.GetObject(hand), IRepositoryObjectResult).Result)
    End Sub

    Private Sub populateColumnListView(ByVal lv As ListView, ByVal dt As DataTable)

        Try

            ' BeginUpdate stops repainting during the rebuild, and the EndUpdate in Finally
            ' resumes it even if filling the list fails.
            lv.BeginUpdate()
            lv.Clear()
            ' A width of -1 sizes each column to its longest item. SetColumnWidths adjusts the
            ' widths again after the rows are added.
            lv.Columns.Add("Column", -1, HorizontalAlignment.Left)
            lv.Columns.Add("Data Type", -1, HorizontalAlignment.Left)

            For Each c As DataColumn In dt.Columns

                ' One row per DataColumn in table order. The column name is the text, the
                ' DataColumn object is passed along with it, and image 0 is used.
                Dim lvi As ListViewItem = lv.Items.Add(ListViewHelper.CreateListItem(c.ColumnName, c, 0))
                lvi.SubItems.Add(c.DataType.Name)

            Next

            ListViewHelper.SetColumnWidths(lv)

        Catch ex As Exception
        Finally
            lv.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Splits EqualPanel into two side-by-side halves of equal width. For example, a width of 600
    ''' puts LeftPanel at 0 to 300 and RightPanel at 300 to 600. CInt rounds a half to even, so a
    ''' width of 301 gives two panels 150 wide.
    ''' </summary>
    Private Sub resizeSourcePanels()
        Try

            EqualPanel.SuspendLayout()

            Dim halfWidth As Integer = CInt(EqualPanel.Width / 2)

            LeftPanel.Top = 0
            LeftPanel.Left = 0
            LeftPanel.Width = halfWidth
            LeftPanel.Height = EqualPanel.Height

            RightPanel.Top = 0
            RightPanel.Left = halfWidth
            RightPanel.Width = halfWidth
            RightPanel.Height = EqualPanel.Height

        Finally
            EqualPanel.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Rerunning the split on every layout keeps the two halves equal while the form is resized.
    ''' </summary>
    Private Sub EqualPanel_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs) Handles EqualPanel.Layout
        resizeSourcePanels()
    End Sub

#End Region

#Region "Comparison Handling"

    ''' <summary>
    ''' Rebuilds the criteria list from scratch. Every cached mapping editor is disposed and
    ''' forgotten, then one list item is added per entry in _comp.Comparisons, in order. Other code
    ''' depends on list index equalling model index: deleteComparison, SelectedIndexChanged and
    ''' refreshComparisons all index the model by list position.
    ''' </summary>
    Private Sub PopulateComparisonList()
        Try

            'list - clear it!
            ComparisonListView.Clear()
            ComparisonListView.Columns.Add("Condition", -1, HorizontalAlignment.Left)
            For Each m As ComparisonMappingUserControl In _mappingControls.Values
                m.Dispose()
            Next
            ComparisonEditorPanel.Controls.Clear()
            _mappingControls.Clear()
            _lastUc = Nothing


            'populate list
            For Each drc As DataRowComparison In _comp.Comparisons
                ComparisonListView.Items.Add(updateComparisonListViewItem(Nothing, drc))
            Next drc

            ListViewHelper.SetColumnWidths(ComparisonListView)

            ' Selecting the first item fires SelectedIndexChanged, which creates and shows its
            ' editor.
            If ComparisonListView.Items.Count > 0 Then ComparisonListView.Items.Item(0).Selected = True


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the label as left description, " = ", right description, with "Unknown" for a missing
    ''' side. For example, left "ID" and no right gives "ID = Unknown". The image index stays 0
    ''' unless either side has a non-empty LastError, which gives 1. A lvi of Nothing is passed when
    ''' adding, and an existing item when refreshing.
    ''' </summary>
    Private Function updateComparisonListViewItem(ByVal lvi As ListViewItem, ByVal drc As DataRowComparison) As System.Windows.Forms.ListViewItem

        Dim imgIdx As Integer

        Dim dispLeft As String = If(drc.Left Is Nothing, "Unknown", drc.Left.Description)
        Dim dispRight As String = If(drc.Right Is Nothing, "Unknown", drc.Right.Description)

        If drc.Left IsNot Nothing AndAlso drc.Left.LastError <> "" Then imgIdx = 1
        If drc.Right IsNot Nothing AndAlso drc.Right.LastError <> "" Then imgIdx = 1

        Dim t As String = dispLeft + " = " + dispRight

        Return ListViewHelper.UpdateListItem(lvi, t, drc, imgIdx)
    End Function


    Private Sub ComparisonAddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonAddItem.Click
        addComparison()
    End Sub

    Private Sub ComparisonDeleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonDeleteMenuItem.Click
        deleteComparison()
    End Sub

    ''' <summary>
    ''' The new criterion is appended to both the model and the list, which keeps their indices
    ''' aligned. Selecting the new item creates its editor.
    ''' </summary>
    Private Sub addComparison()
        Try
            Dim drc As New DataRowComparison()

            _comp.Comparisons.Add(drc)
            SomethingChanged()
            Dim lvi As ListViewItem = updateComparisonListViewItem(Nothing, drc)

            ComparisonListView.Items.Add(lvi)
            lvi.Selected = True

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the first selected index. With nothing selected, Item(0) throws and the catch leaves
    ''' everything unchanged.
    ''' </summary>
    Private Sub deleteComparison()
        Try

            Dim idx As Integer = ComparisonListView.SelectedIndices.Item(0)

            ComparisonListView.Items.RemoveAt(idx)
            SomethingChanged()
            ' The model entry at the same index is removed, so list and model stay aligned.
            _comp.Comparisons.RemoveAt(idx)

            ' Selects the item that takes the deleted one's place, or the new last item. For
            ' example, deleting index 2 of 3 gives Min(2, 1) = 1. Deleting the only item gives -1,
            ' so nothing is selected.
            idx = Math.Min(idx, (ComparisonListView.Items.Count - 1))
            If idx >= 0 Then
                ComparisonListView.Items.Item(idx).Selected = True
            End If

        Catch ex As Exception
        End Try
    End Sub


    Private Sub ComparisonListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComparisonListView.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                deleteComparison()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComparisonListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonListView.SelectedIndexChanged
        Try

            ' The event also fires while a selection is being cleared. Only a single selection
            ' swaps editors, so the previous editor stays visible otherwise.
            If ComparisonListView.SelectedIndices.Count <> 1 Then Exit Sub

            Dim idx As Integer = ComparisonListView.SelectedIndices.Item(0)
            Dim drc As DataRowComparison = _comp.Comparisons.Item(idx)

            Dim uc As ComparisonMappingUserControl = Nothing
            ' Editors are cached per criterion object, so going back to a criterion shows the same
            ' editor with its state. A new editor gets both source tables and is subscribed to
            ' MappingFunctionChanged so that edits trigger refreshComparisons.
            If _mappingControls.TryGetValue(drc, uc) Then
                uc.Visible = True
                uc.BringToFront()
            Else
                uc = New ComparisonMappingUserControl(_comp, drc, CType(_rep.GetObject(_comp.SourceLeft), IRepositoryObjectResult).Result, CType(_rep.GetObject(_comp.SourceRight), IRepositoryObjectResult).Result)
                uc.Dock = DockStyle.Fill
                AddHandler uc.MappingFunctionChanged, AddressOf MappingFunctionChangedHandler
                _mappingControls.Add(drc, uc)
                ComparisonEditorPanel.Controls.Add(uc)
            End If

            ' Hides the editor shown before unless it is the one just shown. Exactly one cached
            ' editor is visible at a time.
            If Not _lastUc Is Nothing Then
                If _lastUc IsNot uc Then
                    _lastUc.Visible = False
                End If
            End If
            _lastUc = uc

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads both source tables and lets ConfigureComparisons reapply them to every criterion.
    ''' Then the label and error icon of each list item are refreshed in place by index, and
    ''' SetError is called on each editor that already exists.
    ''' </summary>
    Private Sub refreshComparisons()
        Try

            Dim tR As DataTable = CType(_rep.GetObject(_comp.SourceLeft), IRepositoryObjectResult).Result
            Dim tS As DataTable = CType(_rep.GetObject(_comp.SourceRight), IRepositoryObjectResult).Result

            _comp.ConfigureComparisons(tR, tS)

            For i As Integer = 0 To _comp.Comparisons.Count - 1
                updateComparisonListViewItem(ComparisonListView.Items.Item(i), _comp.Comparisons(i))
                If _mappingControls.ContainsKey(_comp.Comparisons(i)) Then
                    Dim m As ComparisonMappingUserControl = _mappingControls(_comp.Comparisons(i))
                    m.SetError()
                End If
            Next

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public so it can be attached as the MappingFunctionChanged handler of each editor. Any
    ''' mapping edit refreshes every criterion and marks the form changed.
    ''' </summary>
    Public Sub MappingFunctionChangedHandler(ByVal sender As ComparisonMappingUserControl)
        Try

            refreshComparisons()
            SomethingChanged()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub generateMappings()
        Try

            ' Existing criteria are replaced only after the user confirms. Answering No exits
            ' before anything is marked changed.
            If _comp.Comparisons.Count > 0 Then
                If MsgBox("Discard existing comparison criteria?", MsgBoxStyle.YesNo, "Generate default comparison") <> MsgBoxResult.Yes Then Exit Sub
            End If
            SomethingChanged()

            DatasetDiffFactory.CreateMappings(_comp)
            ' Rebuilding the list disposes the old editors, since they belong to the discarded
            ' criteria.
            PopulateComparisonList()

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "IVisualPropertyMemento Members"

    Public Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            ' The memento records this form and the identifier of the displayed comparison.
            Return New DatasetComparisonFormVisualPropertyMemento(Me, _origComp.Identifier)
        End Get
        Set(ByVal Value As SetMemento)
            Try
                ' A value that is not a DatasetComparisonFormVisualPropertyMemento fails the cast
                ' and is ignored.
                CType(Value, DatasetComparisonFormVisualPropertyMemento).SetState(Me)
            Catch ex As Exception
            End Try

        End Set
    End Property

    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements IVisualPropertyMemento.StateChanging

    Private Sub RaiseIVisualPropertyMementoChangeArgs(ByVal oldObject As RepositoryObject, ByVal newObject As RepositoryObject)
        Dim args As New IVisualPropertyMementoChangeArgs(oldObject, newObject)
        RaiseEvent StateChanging(Me, args)
    End Sub

#End Region

#Region "Result pannel handling"

    ''' <summary>
    ''' Maps the click position to the same regions the Paint handler labels. With a width of 600, x
    ''' below 200 is Left, 200 to 299 is LeftInner, above 400 is Right, and 300 to 400 is
    ''' RightInner.
    ''' </summary>
    Private Sub VennPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VennPanel.MouseUp
        Try
            Dim halfWidth As Integer = VennPanel.Width \ 2
            Dim thirdWidth As Integer = VennPanel.Width \ 3

            Dim rs As DatasetComparison.ResultSet

            Dim p As Integer = e.X
            If p < halfWidth Then
                If p < thirdWidth Then
                    rs = DatasetComparison.ResultSet.Left
                Else
                    rs = DatasetComparison.ResultSet.LeftInner
                End If
            ElseIf p > (thirdWidth * 2) Then
                rs = DatasetComparison.ResultSet.Right
            Else
                rs = DatasetComparison.ResultSet.RightInner
            End If
            launchResultOwnedForm(rs)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub drawVennDiagram()

        ' Refresh repaints at once through VennPanel_Paint instead of waiting for a later paint.
        VennPanel.Refresh()

    End Sub

    ''' <summary>
    ''' Draws two ellipses, each two thirds of the width, overlapping in the middle third. With a
    ''' width of 600, the left ellipse spans 0 to 400 and the right one 199 to 599. Clipping to one
    ''' half at a time recolours the overlap separately on each side of x 300, which makes four
    ''' regions. Dashed lines are drawn at 200, 300 and 400.
    ''' </summary>
    Private Sub VennPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles VennPanel.Paint
        Try
            Dim g As Graphics = e.Graphics
            Dim vennFont As Font = VennPanel.Font

            ' One less than the height keeps the bottom edge of the ellipses inside the panel.
            Dim dHeight As Integer = VennPanel.ClientRectangle.Height - 1
            Dim sHalfWidth As Integer = VennPanel.ClientRectangle.Width \ 2
            Dim sThirdWidth As Integer = VennPanel.ClientRectangle.Width \ 3
            Dim sSixthWidth As Integer = VennPanel.ClientRectangle.Width \ 6
            Dim sTwelvesWidth As Integer = VennPanel.ClientRectangle.Width \ 12

            Dim leftRect As Rectangle = New Rectangle(0, 0, (sThirdWidth * 2), dHeight)
            Dim rightRect As Rectangle = New Rectangle(sThirdWidth - 1, 0, (sThirdWidth * 2), dHeight)


            ' Static locals are created on the first paint and reused by every later paint of this
            ' form.
            Static leftBrush As Brush = New SolidBrush(Color.DimGray)
            Static leftInnerBrush As Brush = New SolidBrush(Color.Gray)
            Static rightInnerBrush As Brush = New SolidBrush(Color.LightGray)
            Static rightBrush As Brush = New SolidBrush(Color.Silver)

            g.FillEllipse(leftBrush, leftRect)
            g.FillEllipse(rightInnerBrush, rightRect)

            g.SetClip(New Rectangle(sHalfWidth, 0, sHalfWidth, dHeight))
            g.FillEllipse(rightBrush, leftRect)

            g.SetClip(New Rectangle(0, 0, sHalfWidth, dHeight))
            g.FillEllipse(leftInnerBrush, rightRect)

            g.ResetClip()

            Using p As New Pen(Color.Black)
            p.DashStyle = Drawing2D.DashStyle.Dash

            g.DrawLine(p, sThirdWidth, 0, sThirdWidth, dHeight)
            g.DrawLine(p, sHalfWidth, 0, sHalfWidth, dHeight)
            g.DrawLine(p, (sThirdWidth * 2), 0, (sThirdWidth * 2), dHeight)
            End Using

            Dim ds As DatasetComparison.DifferenceStatistics = _origComp.Progress
            ' While the timer runs, the labels show the running comparison's live statistics.
            ' Otherwise they show the completed results of _origComp.
            If ProgressTimer.Enabled Then ds = _comp.Progress

            ' Labels are centred vertically and horizontally on each region's midpoint. With a
            ' width of 600 the midpoints are 100 for Left, 500 for Right, 250 for LeftInner and
            ' 350 for RightInner.
            Dim yPos As Integer = (VennPanel.Height - CInt(vennFont.GetHeight())) \ 2

            Dim resultText As String = ds.ResultSetText(DatasetComparison.ResultSet.Left)
            Dim msize As SizeF = g.MeasureString(resultText, vennFont)
            g.DrawString(resultText, vennFont, Brushes.Black, sSixthWidth - (msize.Width / 2), yPos)

            resultText = ds.ResultSetText(DatasetComparison.ResultSet.Right)
            msize = g.MeasureString(resultText, vennFont)
            g.DrawString(resultText, vennFont, Brushes.Black, VennPanel.Width - sSixthWidth - (msize.Width / 2), yPos)

            resultText = ds.ResultSetText(DatasetComparison.ResultSet.LeftInner)
            msize = g.MeasureString(resultText, vennFont)
            g.DrawString(resultText, vennFont, Brushes.Black, sHalfWidth - sTwelvesWidth - (msize.Width / 2), yPos)

            resultText = ds.ResultSetText(DatasetComparison.ResultSet.RightInner)
            msize = g.MeasureString(resultText, vennFont)
            g.DrawString(resultText, vennFont, Brushes.Black, sHalfWidth + sTwelvesWidth - (msize.Width / 2), yPos)

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "ToolStrip handling and ToolStrip Buttons"

    ''' <summary>
    ''' The toolbar buttons reuse the same routines as the context menu and the Delete key.
    ''' </summary>
    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click
        addComparison()
    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
        deleteComparison()
    End Sub

    Private Sub WizzardToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WizzardToolStripButton.Click
        generateMappings()
    End Sub

#End Region

End Class
