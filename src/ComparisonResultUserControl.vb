''' <summary>
''' Shows one dataset comparison result in a grid and keeps its row selection in step with other
''' views. The constructor stores the result and looks up its parent comparison in the same
''' repository. On load, the grid and its context menu are configured, the control registers with
''' RowHighlightManager, and a RuleTreeGridController is attached whose GridRebind event refreshes
''' the row count and grid formatting. Selection goes out through Grid_SelChange and comes back in
''' through SelectRows, which acts only when the identifier names this result.
''' </summary>
Public Class ComparisonResultUserControl
    Implements IRowSelected
    Implements IHighlightRows
    Implements IVisualPropertyMemento

#Region "Constructor"

    Public Sub New(ByVal res As DatasetComparisonResultSetRepositoryObject)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _res = res
        ' _res must be assigned first, because the parent comparison is found through its
        ' repository and ParentIdentifier; the creation date shown later comes from this parent
        ' object.
        _diff = _res.Repository.GetObject(_res.ParentIdentifier)

    End Sub

#End Region

#Region "Form Events"

    Private Sub ComparisonResultUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            DataGridHelper.SetupDefaultGrid(Grid)
            DataGridHelper.BuildGridDataViewSubMenu(Grid, GridContextMenu.MenuItems)
            DataGridHelper.AddNavigateNextSelection(Grid, GridContextMenu.MenuItems)
            DataGridQuickStatsHelper.AddQuickStatsMenuItem(Grid, GridContextMenu.MenuItems)
            Grid.ContextMenu = GridContextMenu
            ' ParentForm is only set once the control sits on a form, so this registration waits
            ' for Load rather than running in the constructor.
            RowHighlightManager.Attach(Me, ParentForm)
            _filter = New RuleTreeGridController(_res, Grid)
            ' The handler is added before populateForm runs, and populateForm also calls
            ' GridRebind directly, so the row count is filled on first display and again whenever
            ' the controller raises GridRebind.
            AddHandler _filter.GridRebind, AddressOf GridRebind
            ToolStripHelper.ManageExpandingToolStripItem(Me.DescToolStripItem)
            populateForm()
        Catch ex As Exception

        End Try
    End Sub

    'populate form controls
    Private Sub populateForm()
        Try
            DescToolStripItem.Object = _res
            Text = _res.Description
            GridRebind()
            ExecutionDateTextBox.Text = DateTimeHelper.ToLongDateTimeString(_diff.CreationDate)
        Catch ex As Exception
            ' The message box title is the control's Text, which holds the result description if
            ' that assignment succeeded before the failure.
            System.Windows.Forms.MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

#End Region

#Region "Data Grid Events"

    Private Sub Grid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles Grid.SelChange
        Try
            ' Sends this result's Identifier with the selected data row indices so other
            ' registered views can match rows; receivers filter on that identifier in their own
            ' SelectRows.
            RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(_res.Identifier, DataGridHelper.GetSelectedDataRowIndicies(Grid)))
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Toolstrip"

    'filter the datagrid
    Private Sub FilterToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterToolStripButton.Click
        Try
            _filter.LaunchDataViewFilterWindow(ParentForm)
        Catch ex As Exception

        End Try
    End Sub

    ' update gridrow count text box with current rows
    Private Sub GridRebind()
        Try
            ' RowCountText comes from the filter controller, so the count tracks its current view;
            ' widths, captions and cell highlighting are reapplied after every rebind.
            RowCountTextBox.Text = _filter.RowCountText
            DataGridHelper.SetWidthsIfSensible(Grid)
            DataGridHelper.SetDataTableColumnCaptions(Grid)
            DataGridHelper.HighlightGridCells(Grid)
        Catch ex As Exception

        End Try
    End Sub

    'bring up the chart window
    Private Sub ChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChartToolStripButton.Click
        launchChart()
    End Sub

    'chart the data
    Private Sub launchChart()
        Try
            Dim chartForm As DatasetChartForm
            ' The chart is built from a handle to the whole result in the repository, not from the
            ' grid's filtered rows.
            chartForm = New DatasetChartForm(_res.Repository, _res.CreateHandle)
            ' Sharing the host form's MDI parent opens the chart as a sibling window, not as a
            ' child of this control.
            chartForm.MdiParent = ParentForm.MdiParent
            chartForm.Show()
        Catch ex As Exception

        End Try
    End Sub

    'open the comparison
    Private Sub DiffStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiffToolStripButton.Click
        Try
            ' Opens the parent comparison, not this result.
            EditorFormFactory.OpenDefaultEditor(_diff)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Unused code"

    Private Sub Grid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.Click

    End Sub

#End Region

#Region "Selection Management"

    Public Event RowsSelected(ByVal sender As Object, ByVal e As RowSelectionEventArgs) Implements IRowSelected.RowsSelected

    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements IRowSelected.SelectRows

        Try
            ' Highlight requests carry the identifier of the result they belong to, so requests
            ' for other results are ignored here; retainSelection decides whether existing
            ' selected rows stay.
            If _res.Identifier <> Identifier Then Exit Sub

            DataGridHelper.IHighlightRowsSelectRows(Grid, indices, retainSelection)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ClearSelection() Implements IRowSelected.ClearSelection

        Grid.SelectedRows.Clear()

    End Sub

    Public Sub NavigateToFirstSelection() Implements IRowSelected.NavigateToFirstSelection

        DataGridHelper.NavigateToFirstSelectedRow(Grid)

    End Sub

#End Region

#Region "Private Properties"

    Private _res As DatasetComparisonResultSetRepositoryObject
    Private _diff As DatasetComparison
    Private _filter As RuleTreeGridController

#End Region

#Region "State Methods"

    Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            ' Only the result identifier is captured in the memento.
            Return New DatasetComparisonResultControlVisualPropertyMemento(_res.Identifier)
        End Get
        Set(ByVal Value As SetMemento)
            Try

            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Event StateChanging( _
            ByVal Sender As Object, _
            ByVal e As IVisualPropertyMementoChangeArgs _
                ) Implements IVisualPropertyMemento.StateChanging

#End Region

End Class

''' <summary>
''' Memento holding the identifier of the comparison result shown by a control; the parameterless
''' constructor leaves Identifier unset.
''' </summary>
Public Class DatasetComparisonResultControlVisualPropertyMemento

    Inherits SetMemento

    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String)

        Identifier = id

    End Sub

End Class
