' Binds a C1TrueDBGrid to the rows chosen by a rule tree over a repository object's result table,
' using a RuleTreeDataViewController as the per-rule view cache. Setting SourceObject, edits from
' the spline editor and opening the filter window all lead to buildSelectedRuleGridDataSource.
' That method asks the tree for a view, falls back to all rows on failure, reselects the grid rows
' and raises GridRebind. The filter window is created on demand and, when closed, saves its
' position and rebinds to the unfiltered table. SuspendUpdates and ResumeUpdates hide the window
' and defer rebuilds, running one skipped rebuild on resume.
Partial Public Class RuleTreeGridController

    Private RuleTreeSplineControl As RuleTreeSplineEditorUserControl
    Private _grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public CurrentView As DataView
    Private ViewCache As RuleTreeDataViewController
    ''' <summary>
    ''' The default tree exists before any constructor body runs, so the first constructor can hand
    ''' it to the view cache.
    ''' </summary>
    Private _ruleTree As New RuleTree(True)
    Private _ro As RepositoryObject

    Public BindError As String

#Region "Constructors"

    Public Sub New(ByVal source As RepositoryObject, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        _grid = grid
        ' ViewCache must exist before SourceObject is set, because that setter writes through to
        ' it and then rebuilds the grid.
        ViewCache = New RuleTreeDataViewController(source, RuleTree)
        SourceObject = source
    End Sub

    Public Sub New(ByVal source As RepositoryObject, ByVal ruleTree As RuleTree, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal ruleTreeControl As RuleTreeSplineEditorUserControl)
        _ro = source
        _ruleTree = ruleTree
        _grid = grid
        RuleTreeSplineControl = ruleTreeControl
        ' Fields are assigned directly here, so unlike the other constructor no grid rebuild
        ' happens during construction.
        ViewCache = New RuleTreeDataViewController(source, ruleTree)
        ' RuleTreeSplineControl must not be Nothing here, because AddHandler on a Nothing event
        ' source throws.
        bindRuleTreeSplineControlEvents()
    End Sub

#End Region

#Region "Properties"

    Private Property RuleTree() As RuleTree
        Get
            Return _ruleTree
        End Get
        Set(ByVal value As RuleTree)
            _ruleTree = value
            ' Keeps the cache on the same tree; the cache's setter also discards every cached
            ' view.
            ViewCache.RuleTree = value
        End Set
    End Property

    Public Property SourceObject() As RepositoryObject
        Get
            Return _ro
        End Get
        Set(ByVal value As RepositoryObject)
            _ro = value
            ' The cache is emptied before the rebuild below, so no view from the previous table is
            ' reused.
            ViewCache.SourceObject = value
            buildSelectedRuleGridDataSource()
        End Set
    End Property

#End Region

    Public Sub Refresh()
        Try
            ' The self-assignment re-runs the setter, which empties the view cache and rebuilds;
            ' while Suspended both rebuilds only set the pending flag.
            SourceObject = SourceObject
            buildSelectedRuleGridDataSource()
        Catch ex As Exception
            TraceLog.Log(ex)
            BindError = ex.Message
        End Try
    End Sub

    Private Function resultTable() As DataTable
        Try
            ' Any failure, such as a source that does not implement IRepositoryObjectResult,
            ' yields Nothing instead of an exception.
            Return CType(SourceObject, IRepositoryObjectResult).Result
        Catch ex As Exception
            Return Nothing
        Finally
        End Try
    End Function

    Private Sub buildSelectedRuleGridDataSource()
        Dim dv As DataView = Nothing
        Dim selectedDataRowIndicies() As Integer
        Try
            ' While suspended no rebuild happens. ResumeUpdates runs a skipped rebuild; otherwise it
            ' only rebinds CurrentView.
            If Suspended Then
                _rebuildPending = True
                Return
            End If
            Try
                ' A failure here is recorded in BindError and leaves dv Nothing, which picks the
                ' unfiltered fallback below; a success clears any earlier BindError.
                dv = ViewCache.RuleTree.DataView(ViewCache.DataTable)
                BindError = Nothing
            Catch ex As Exception
                TraceLog.Log(ex)
                BindError = ex.Message
            End Try

            ' The selection is captured before rebinding so the same row indices can be selected
            ' again in the new view afterwards.
            selectedDataRowIndicies = DataGridHelper.GetSelectedDataRowIndicies(_grid)
            If dv IsNot Nothing Then
                bindGrid(dv)
            Else
                buildUnfilteredGridDataSource()
            End If
            If selectedDataRowIndicies.Length > 0 Then
                DataGridHelper.IHighlightRowsSelectRows(_grid, selectedDataRowIndicies, True)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
            BindError = ex.Message
        End Try

    End Sub

    Private Sub buildUnfilteredGridDataSource()
        ' Shows every row of the result table, with no rule filter applied.
        bindGrid(New DataView(resultTable))
    End Sub

    Private Sub bindGrid(ByVal dv As DataView)
        ' CurrentView is what rebindGrid and RowCountText read later.
        CurrentView = dv
        DataGridHelper.SetupDefaultAppearance(_grid, dv)
        RaiseEvent GridRebind()
    End Sub

    Private Sub rebindGrid()
        ' Reapplies the grid setup to the view already held, without asking the rule tree for a
        ' new one.
        DataGridHelper.SetupDefaultAppearance(_grid, CurrentView)
        RaiseEvent GridRebind()
    End Sub

    Public Event GridRebind()

    Public Function RowCountText() As String
        Return DataViewHelper.LongRowCount(CurrentView)
    End Function

#Region "Ruletree change handlers"

    Private Sub SelectedRuleChangedHandler(ByVal rule As RuleTreeRule)
        buildSelectedRuleGridDataSource()
    End Sub

    Private Sub RuleChangedHandler(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
        Try
            somethingChanged()
            ' Views are evicted and the grid rebuilt only when the args ask for it; otherwise only
            ' HasChanges is set.
            If args.RebuildViews Then
                ViewCache.RuleChanged(args.Rule)
                buildSelectedRuleGridDataSource()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RuleCollectionChangedHandler(ByVal sender As Object, ByVal rules As Replay.RuleTreeRuleCollection)
        Try
            somethingChanged()
            ViewCache.RuleCollectionChanged(rules)
            buildSelectedRuleGridDataSource()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Spline Control Ruletree event handlers"
    ''' <summary>
    ''' The spline control's Changed events are private, so they are reached through its interfaces.
    ''' </summary>
    Private Sub bindRuleTreeSplineControlEvents()
        AddHandler RuleTreeSplineControl.SelectedRuleChanged, AddressOf SplineSelectedRuleChangedHandler
        AddHandler CType(RuleTreeSplineControl, IRuleTreeRuleEditor).Changed, AddressOf SplineRuleChangedHandler
        AddHandler CType(RuleTreeSplineControl, IRuleTreeRuleCollectionEditor).Changed, AddressOf SplineRuleCollectionChangedHandler
    End Sub

    Private Sub SplineSelectedRuleChangedHandler(ByVal rule As Replay.RuleTreeRule)
    End Sub

    Private Sub SplineRuleCollectionChangedHandler(ByVal sender As Object, ByVal rules As Replay.RuleTreeRuleCollection)
        somethingChanged()
        buildSelectedRuleGridDataSource()
    End Sub

    Private Sub SplineRuleChangedHandler(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
        somethingChanged()
        buildSelectedRuleGridDataSource()
    End Sub
#End Region

    Public Property HasChanges() As Boolean
    
    Private Sub somethingChanged()
        HasChanges = True
    End Sub

#Region "filter form handling"
    ''' <summary>
    ''' Opens the rule tree filter window over the grid's rows, or brings the open one forward. The
    ''' editor shares this controller's rule tree and view cache, so the tree is kept between
    ''' windows and each edit rebinds the grid to the rows of the checked rules. The window is a
    ''' sibling of owner, reopens where the last one was, and closes with owner.
    ''' </summary>
    Public Sub LaunchDataViewFilterWindow(ByVal owner As Form)
        ' Each controller has at most one filter window, so a second request reuses the open one.
        If _managedRuleTreeForm IsNot Nothing Then
            FormHelper.BringToFrontAndMakeTheDamnThingVisible(_managedRuleTreeForm)
            Return
        End If
        ' A new editor is built for each window but on the same RuleTree and ViewCache, so rules
        ' and cached views survive closing and reopening.
        RuleTreeSplineControl = New RuleTreeSplineEditorUserControl(RuleTree, ViewCache)
        bindRuleTreeSplineControlEvents()
        _managedRuleTreeForm = New UserControlHostForm(owner.Text & " Filter", RuleTreeSplineControl)
        _managedRuleTreeForm.MdiParent = owner.MdiParent
        AddHandler _managedRuleTreeForm.Closing, AddressOf ManagedFilterFormClosingHandler
        AddHandler _managedRuleTreeForm.FormClosed, AddressOf RuleTreeSplineControl.ContainingFormClosed
        ' Removing before adding keeps a single handler attached even when the window is opened
        ' several times for the same owner.
        RemoveHandler owner.Closing, AddressOf FilterFormOwnerClosingHandler
        AddHandler owner.Closing, AddressOf FilterFormOwnerClosingHandler
        ' Restores the last saved visual state when there is one, then makes the window visible.
        applyManagedFormMemento()
        buildSelectedRuleGridDataSource()
    End Sub

    Private Sub FilterFormOwnerClosingHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If _managedRuleTreeForm IsNot Nothing Then
                _managedRuleTreeForm.Close()
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub ManagedFilterFormClosingHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        updateManagedFormMemento()
        ' Clearing the field lets the next LaunchDataViewFilterWindow call build a fresh window.
        _managedRuleTreeForm = Nothing
        RuleTreeSplineControl = Nothing
        ' With the window gone the grid shows all rows, while the rule tree keeps its rules for
        ' the next window.
        buildUnfilteredGridDataSource()
    End Sub


#End Region


#Region "Unsuspending form hack"
    Private _managedRuleTreeForm As Form
    Private _managedRuleTreeFormMemento As ControlVisualPropertyMemento

    Private Sub updateManagedFormMemento()
        ' Must run while _managedRuleTreeForm is still set; both callers take the snapshot before
        ' hiding the form or clearing the field.
        _managedRuleTreeFormMemento = New ControlVisualPropertyMemento(_managedRuleTreeForm)
    End Sub

    Private Sub applyManagedFormMemento()
        If _managedRuleTreeForm IsNot Nothing Then
            If _managedRuleTreeFormMemento IsNot Nothing Then
                _managedRuleTreeFormMemento.SetState(_managedRuleTreeForm)
            End If
            If Not _managedRuleTreeForm.Visible Then
                _managedRuleTreeForm.Visible = True
            End If
        End If
    End Sub

    Public Sub SuspendUpdates()
        Try
            ' Set first, so a rebuild triggered while the window is being hidden is deferred
            ' rather than run.
            Suspended = True
            If _managedRuleTreeForm IsNot Nothing Then
                updateManagedFormMemento()
                _managedRuleTreeForm.Visible = False
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Public Sub ResumeUpdates()
        Try
            ' Cleared first, so grid rebuilds are allowed again when the rebuild or rebindGrid runs.
            Suspended = False
            If _managedRuleTreeForm IsNot Nothing Then
                applyManagedFormMemento()
            End If
            ' A rebuild requested during suspension runs now and only once; otherwise the view
            ' already held is bound again.
            If _rebuildPending Then
                _rebuildPending = False
                buildSelectedRuleGridDataSource()
            Else
                rebindGrid()
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' As a public field it can also be set directly, which skips the window hiding and memento
    ''' handling.
    ''' </summary>
    Public Suspended As Boolean

    ''' <summary>
    ''' Set by buildSelectedRuleGridDataSource while Suspended and consumed once by ResumeUpdates.
    ''' </summary>
    Private _rebuildPending As Boolean

#End Region

End Class
