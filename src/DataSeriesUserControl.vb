''' <summary>
''' Edits one data series against the columns of its source object's result table. On load it fills
''' the X and Y column lists, the filter check box and the visual settings from the series. After
''' that, each edit writes straight back into the series and raises AfterChange. The _loaded flag
''' keeps handlers from writing back or raising events while controls are being filled. The filter
''' editor opens as a single MDI child form held in _filterForm, which closes when the parent form
''' closes. Each colour panel gets a colour dialog on left click and a Reset context menu.
''' </summary>
Public Class DataSeriesUserControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Must implement IRepositoryObjectResult, because the DataTable property casts it. If it does
    ''' not, the cast throws during Load, which then disables the control.
    ''' </summary>
    Private SourceObject As RepositoryObject

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first so the child controls exist. Both arguments must be
    ''' set before Load, since Load dereferences the series and the source object.
    ''' </summary>
    Public Sub New(ByVal ds As DataSeries, ByVal ro As RepositoryObject)
        Me.New()
        _ds = ds
        Me.SourceObject = ro
    End Sub

    Private ReadOnly Property DataTable() As DataTable
        Get
            Return CType(Me.SourceObject, IRepositoryObjectResult).Result
        End Get
    End Property

    Private _ds As DataSeries
    ''' <summary>
    ''' Replacing the series does not repopulate the controls; only populateVisualSettings re-reads
    ''' the visual fields.
    ''' </summary>
    Public Property Series() As DataSeries
        Get
            Return _ds
        End Get
        Set(ByVal Value As DataSeries)
            _ds = Value
        End Set
    End Property

    ''' <summary>
    ''' Optional; when set, its Text follows committed legend edits.
    ''' </summary>
    Public TreeNode As TreeNode
    Private _loaded As Boolean

    Private Sub DataSeriesUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Selecting an index here raises SelectedIndexChanged, but _loaded is still False, so
            ' nothing is written back.
            Me.populateColumnListBox(XColumnComboBox, DataTable, _ds.XColumn.ColumnName)
            Me.populateColumnListBox(YColumnComboBox, DataTable, _ds.YColumn.ColumnName)
            Me.FilterCheckBox.Checked = _ds.RuleTreeEnabled

            Me.AddColorClearMenus()
            Me.populateVisualSettings()

            ' This is set only once loading has finished, so a partly loaded control takes no edits.
            _loaded = True

        Catch ex As System.Exception
            ' Loading failed, so the control is disabled rather than left editing a partly loaded series.
            Me.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Adds every column of dt in table order and selects the one whose name equals colName. For
    ''' columns A, B, C and colName "B", index 1 is selected. If no column matches, selectIndex
    ''' stays -1 and the box is left with no selection. Errors are swallowed, and EndUpdate runs in
    ''' Finally so the box always resumes drawing.
    ''' </summary>
    Private Sub populateColumnListBox(ByVal lb As ComboBox, ByVal dt As DataTable, ByVal colName As String)

        Try
            lb.BeginUpdate()
            ' Clearing first means a repeated load does not duplicate items.
            lb.Items.Clear()

            Dim col As DataColumn
            Dim i As Integer
            Dim selectIndex As Integer
            selectIndex = -1
            For Each col In dt.Columns
                lb.Items.Add(col.ColumnName)
                If col.ColumnName = colName Then
                    selectIndex = i
                End If
                i += 1
            Next
            If (selectIndex >= 0) Then lb.SelectedIndex = selectIndex

        Catch ex As System.Exception
        Finally
            lb.EndUpdate()
        End Try

    End Sub

    Private Sub XColumnComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles XColumnComboBox.SelectedIndexChanged
        If Not Me._loaded Then Exit Sub
        ' Only renames the existing column object of the series; the selected item is the column
        ' name string added during population.
        _ds.XColumn.ColumnName = CStr(Me.XColumnComboBox.SelectedItem)
        Me.raiseAfterChange()
    End Sub

    Private Sub YColumnComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles YColumnComboBox.SelectedIndexChanged
        If Not Me._loaded Then Exit Sub
        _ds.YColumn.ColumnName = CStr(Me.YColumnComboBox.SelectedItem)
        Me.raiseAfterChange()
    End Sub

    Public Event ShowHighlightedRows(ByVal sender As DataSeriesUserControl, ByVal series As DataSeries)
    Private Sub ShowHighlightedRowsLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowHighlightedRowsLabel.Click
        ' Gives listeners the series whose highlighted rows should be shown.
        RaiseEvent ShowHighlightedRows(Me, _ds)
    End Sub

    Private _filterForm As Form

#Region " Filter "


    ''' <summary>
    ''' Attached to the rule editor's Changed event, so rule edits notify listeners like any other
    ''' edit.
    ''' </summary>
    Private Sub FilterChanged(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
        Try
            Me.raiseAfterChange()

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Edits the series' own rule tree over its source rows; an open editor is brought forward.
    ''' </summary>
    Private Sub launchDataViewFilterWindow()
        ' Only one filter form per control; later clicks reuse it.
        If _filterForm IsNot Nothing Then
            FormHelper.BringToFrontAndMakeTheDamnThingVisible(_filterForm)
            Return
        End If
        ' Creates an empty tree so the editor has something to edit; FilterFormClosed drops it
        ' again if it is still empty.
        If _ds.RuleTree Is Nothing Then _ds.RuleTree = New RuleTree
        Dim editor As New RuleTreeSplineEditorUserControl(_ds.RuleTree, New RuleTreeDataViewController(SourceObject, _ds.RuleTree))
        AddHandler CType(editor, IRuleTreeRuleEditor).Changed, AddressOf FilterChanged
        _filterForm = New UserControlHostForm(_ds.VisualSettings.Legend & " Filter", editor)
        _filterForm.MdiParent = ApplicationInfo.MainMDIWindow
        AddHandler _filterForm.Closing, AddressOf FilterFormClosed
        AddHandler _filterForm.FormClosed, AddressOf editor.ContainingFormClosed
        ' Removing before adding keeps the parent's handler attached once, even when the editor is
        ' reopened several times.
        RemoveHandler ParentForm.Closing, AddressOf ParentFormClosing
        AddHandler ParentForm.Closing, AddressOf ParentFormClosing
        _filterForm.Show()
    End Sub

    ''' <summary>
    ''' Clearing _filterForm lets the next Edit click build a new form. A tree left with zero rules
    ''' is set to Nothing, so the series carries no empty filter.
    ''' </summary>
    Private Sub FilterFormClosed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        _filterForm = Nothing
        If (_ds.RuleTree.Rules.Count = 0) Then _ds.RuleTree = Nothing
    End Sub

    Private Sub ParentFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' Closing the editor here means it does not outlive the form that hosts this control.
            If (Not _filterForm Is Nothing) Then _filterForm.Close()

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The legend is committed on focus loss, and only if it differs, so tabbing through the box
    ''' raises no AfterChange.
    ''' </summary>
    Private Sub LegendTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles LegendTextBox.Leave
        If Not Me._loaded Then Exit Sub

        Dim newLegend As String
        newLegend = Me.LegendTextBox.Text
        If Not newLegend = _ds.VisualSettings.Legend Then
            _ds.VisualSettings.Legend = newLegend
            If (Not Me.TreeNode Is Nothing) Then Me.TreeNode.Text = newLegend
            Me.raiseAfterChange()
        End If
    End Sub

    Private Sub LegendTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LegendTextBox.TextChanged

    End Sub

    ''' <summary>
    ''' Toggles only whether the rule tree applies; the tree itself is unchanged.
    ''' </summary>
    Private Sub FilterCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FilterCheckBox.CheckedChanged
        If Not Me._loaded Then Exit Sub
        _ds.RuleTreeEnabled = Me.FilterCheckBox.Checked
        Me.raiseAfterChange()
    End Sub

    Private Sub EditFilterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditFilterButton.Click
        Try
            launchDataViewFilterWindow()
        Catch ex As System.Exception
        End Try
    End Sub

#End Region

#Region " Visual Setting "

    ''' <summary>
    ''' Setting VisibleCheckBox here raises CheckedChanged. After loading, that writes the same
    ''' value back and raises AfterChange.
    ''' </summary>
    Public Sub populateVisualSettings()
        Me.LegendTextBox.Text = _ds.VisualSettings.Legend
        Me.PlotStyleColorPanel.BackColor = _ds.VisualSettings.PlotStyleColor
        Me.LineStyleColorPanel.BackColor = _ds.VisualSettings.LineStyleColor
        Me.VisibleCheckBox.Checked = _ds.VisualSettings.Visible
    End Sub

#Region " Set Line Style Coloring "

    Private Sub LineStyleColorPanel_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LineStyleColorPanel.MouseDown
        ' Non-left buttons skip the dialog, so a right click reaches the Reset context menu.
        If (e.Button And MouseButtons.Left) = 0 Then Exit Sub
        ' Passing a property ByRef makes VB copy the value in and write it back after the call. A
        ' cancelled dialog therefore writes back the unchanged colour, and AfterChange is still
        ' raised.
        EditColor(_ds.VisualSettings.LineStyleColor)
        LineStyleColorPanel.BackColor = _ds.VisualSettings.LineStyleColor
        Me.raiseAfterChange()
    End Sub

    Private Sub PlotStyleColorPanel_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PlotStyleColorPanel.MouseDown
        If (e.Button And MouseButtons.Left) = 0 Then Exit Sub
        EditColor(_ds.VisualSettings.PlotStyleColor)
        PlotStyleColorPanel.BackColor = _ds.VisualSettings.PlotStyleColor
        Me.raiseAfterChange()
    End Sub

    Private Sub AddColorClearMenus()
        buildColorClearMenus(LineStyleColorPanel)
        buildColorClearMenus(PlotStyleColorPanel)
    End Sub

    ''' <summary>
    ''' Each panel gets its own menu whose Reset item carries the panel in Tag, so one handler
    ''' serves both panels.
    ''' </summary>
    Private Sub buildColorClearMenus(ByVal p As Panel)
        Dim cm As ContextMenu
        cm = New ContextMenu
        Dim mi As MenuItem
        mi = cm.MenuItems.Add("Reset", New EventHandler(AddressOf ResetColorMenuHandler))
        mi.Tag = p
        p.ContextMenu = cm
    End Sub

    Private Sub ResetColorMenuHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any tag other than the line panel is treated as the plot panel.
        If CType(sender, MenuItem).Tag Is LineStyleColorPanel Then
            LineStyleColorPanel.BackColor = Color.Empty
            _ds.VisualSettings.LineStyleColor = Color.Empty
        Else
            PlotStyleColorPanel.BackColor = Color.Empty
            _ds.VisualSettings.PlotStyleColor = Color.Empty
        End If
        Me.raiseAfterChange()
    End Sub

    ''' <summary>
    ''' The dialog opens at the current colour, and c changes only on OK; an exception leaves c as
    ''' it was.
    ''' </summary>
    Private Sub EditColor(ByRef c As Color)
        Try
            ColorDialog.Color = c
            If ColorDialog.ShowDialog() = DialogResult.OK Then c = ColorDialog.Color
        Catch ex As System.Exception
        End Try
    End Sub

#End Region

    Private Sub VisibleCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VisibleCheckBox.CheckedChanged
        If Not Me._loaded Then Exit Sub
        _ds.VisualSettings.Visible = Me.VisibleCheckBox.Checked
        Me.raiseAfterChange()
    End Sub

    Public Event AfterChange(ByVal sender As Object)
    ''' <summary>
    ''' Public but gated by _loaded, so calls made before loading finishes, or after a failed load,
    ''' raise nothing.
    ''' </summary>
    Public Sub raiseAfterChange()
        If Me._loaded Then RaiseEvent AfterChange(Me)
    End Sub

#End Region

End Class
