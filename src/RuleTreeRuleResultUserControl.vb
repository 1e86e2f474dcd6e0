''' <summary>
''' Shows the rows a rule of a rule tree yields from a DataView in a grid, and keeps that grid's row
''' selection in step with other views through RowHighlightManager, keyed on the source handle's
''' Identifier. The constructor only stores the handle, tree, rule and view. Load sets up the grid
''' and its context menu, registers with the highlight manager and binds the data. RuleChanged later
''' swaps in a new view and rebinds through the same GridRebind path. The chart button opens a chart
''' of a cloned tree that exports only this rule's rows.
''' </summary>
Public Class RuleTreeRuleResultUserControl
    Implements IRowSelected, IHighlightRows

    Private SourceHandle As RepositoryObjectHandle

    Public Sub New(ByVal hand As RepositoryObjectHandle, ByVal tree As RuleTree, ByVal rule As RuleTreeRule, ByVal view As DataView)
        InitializeComponent()
        SourceHandle = hand
        RuleTree = tree
        _rule = rule
        DataView = view
    End Sub

    Private RuleTree As RuleTree
    Private _rule As RuleTreeRule
    Private DataView As DataView

    Private GridContextMenu As New ContextMenu

    ''' <summary>
    ''' Any exception here is swallowed, so a failure in one step silently skips every later step,
    ''' including the first bind of the data.
    ''' </summary>
    Private Sub RuleTreeRuleResultUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            DataGridHelper.SetupDefaultGrid(Grid)
            DataGridHelper.BuildGridDataViewSubMenu(Grid, GridContextMenu.MenuItems)
            DataGridHelper.AddNavigateNextSelection(Grid, GridContextMenu.MenuItems)
            DataGridQuickStatsHelper.AddQuickStatsMenuItem(Grid, GridContextMenu.MenuItems)
            Grid.ContextMenu = GridContextMenu
            ' ParentForm is only set once the control sits on a form, which is why registration
            ' happens in Load and not in the constructor.
            RowHighlightManager.Attach(Me, ParentForm)
            populateForm()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub populateForm()
        Try
            Me.Text = _rule.Description
            GridRebind()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Grid_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles Grid.SelChange
        Try
            ' The selected row indices go out tagged with this source's Identifier, so only views
            ' of the same source mirror them through SelectRows.
            RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(Me.SourceHandle.Identifier, DataGridHelper.GetSelectedDataRowIndicies(Grid)))
        Catch ex As Exception

        End Try
    End Sub


    Public Event RowsSelected(ByVal sender As Object, ByVal e As RowSelectionEventArgs) Implements IRowSelected.RowsSelected

    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements IRowSelected.SelectRows
        Try
            ' Requests for another source are ignored, so indices meant for a different table
            ' never select rows here.
            If Me.SourceHandle.Identifier <> Identifier Then Exit Sub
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

    ''' <summary>
    ''' The caption set in populateForm stays as it was; only the data, the row count and the column
    ''' layout are refreshed.
    ''' </summary>
    Public Sub RuleChanged(ByVal dv As DataView)
        Me.DataView = dv
        GridRebind()
    End Sub

    ''' <summary>
    ''' Captions, widths and cell highlighting work on the bound columns, so they run after
    ''' DataSource is set; a view of 42 rows shows "42 Rows".
    ''' </summary>
    Private Sub GridRebind()
        Try
            Grid.DataSource = DataView
            RowCountTextBox.Text = DataView.Count & " Rows"
            DataGridHelper.SetDataTableColumnCaptions(Grid)
            DataGridHelper.SetWidthsIfSensible(Grid)
            DataGridHelper.HighlightGridCells(Grid)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChartToolStripButton.Click
        launchChart()
    End Sub

    Private Sub launchChart()
        Try
            ' The chart gets a deep copy of the tree, so flags changed below leave this control's
            ' tree as it is.
            Dim clone As RuleTree = Me.RuleTree.DeepClone
            RuleTreeRule.SetExportRows(clone.Rules, False)
            ' The bridge maps this tree's rule identifiers to their clones, so clearing every
            ' clone's ExportRows and then setting it only on this rule's clone limits the chart to
            ' this rule's rows. A missing identifier makes Item throw, and the catch shows the
            ' message.
            Dim bridge As Dictionary(Of String, RuleTreeRule) = Me.RuleTree.GenerateBridge(Me.RuleTree, clone)
            Dim bridgeRule As RuleTreeRule = bridge.Item(_rule.Identifier)
            bridgeRule.ExportRows = True
            Dim handleclone As RepositoryObjectHandle = SourceHandle.DeepClone
            Dim chart As New DatasetChartRepositoryObject(Repository.DefaultRepository, New RepositoryObjectHandleCollection(handleclone))

            Dim series As DataSeries
            ' A chart built with exactly one series reuses it; otherwise a series is added on the
            ' first column of the view's table.
            If chart.Series.Count = 1 Then
                series = chart.Series(0)
                chart.Series(0).RuleTree = clone
            Else
                Dim colname As String = Me.DataView.Table.Columns(0).ColumnName
                series = New DataSeries(handleclone, colname, colname, clone)
                chart.Series.Add(series)

            End If
            series.RuleTreeEnabled = True
            series.Description = bridgeRule.Description

            Dim newForm As New DatasetChartForm(Repository.DefaultRepository, chart)
            ' The chart opens as a sibling window under the same MDI parent as the form hosting
            ' this control.
            newForm.MdiParent = Me.ParentForm.MdiParent
            newForm.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub Grid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.Click

    End Sub

    Private Sub CopyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripButton.Click
        Try
            DataGridHelper.ClipboardCopySelectedCells(Grid)
        Catch ex As Exception

        End Try
    End Sub
End Class
