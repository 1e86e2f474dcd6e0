Partial Class LOVUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents TupleListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CountTupleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AggregateResultGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents DrilldownResultGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents AggregateResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DrillDownResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SimpleAggGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents SimpleAggTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SimpleAggClearRowMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SimpleAggClearColumnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SimpleAggSelectColumnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SimpleMeasuesContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AggregateResultDrilldownMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SimpleAggSelectRowMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ErrorTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ErrorRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents DuplicatesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents CardinalityAnyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CardinalityDuplicateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CardinalityRangeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CardinalityUniqueRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CardinalityLessNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents CardinalityGreaterNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents AggregateResultsGridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents DrilldownResultGridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents TupleContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents TupleClearFunctionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents TupleAsciiPatternMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TupleToUpperMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TupleToLowerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TupleTrimWhitespaceMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteTupleMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RowCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExecutionDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConnectionStringTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ExecuteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BrowseDataSourceToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilterToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChartToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DescToolStripUserControl As Replay.ToolStripRepositoryObjectDescription
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LOVUserControl))
        Me.TupleListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TupleContextMenu = New System.Windows.Forms.ContextMenu
        Me.DeleteTupleMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.TupleClearFunctionMenuItem = New System.Windows.Forms.MenuItem
        Me.TupleAsciiPatternMenuItem = New System.Windows.Forms.MenuItem
        Me.TupleToUpperMenuItem = New System.Windows.Forms.MenuItem
        Me.TupleToLowerMenuItem = New System.Windows.Forms.MenuItem
        Me.TupleTrimWhitespaceMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainTabControl = New System.Windows.Forms.TabControl
        Me.DuplicatesTabPage = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CardinalityUniqueRadioButton = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.CardinalityLessNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.CardinalityGreaterNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.CardinalityRangeRadioButton = New System.Windows.Forms.RadioButton
        Me.CardinalityDuplicateRadioButton = New System.Windows.Forms.RadioButton
        Me.CardinalityAnyRadioButton = New System.Windows.Forms.RadioButton
        Me.CountTupleCheckBox = New System.Windows.Forms.CheckBox
        Me.SimpleAggTabPage = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.SimpleAggGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.SimpleMeasuesContextMenu = New System.Windows.Forms.ContextMenu
        Me.SimpleAggSelectRowMenuItem = New System.Windows.Forms.MenuItem
        Me.SimpleAggSelectColumnMenuItem = New System.Windows.Forms.MenuItem
        Me.SimpleAggClearRowMenuItem = New System.Windows.Forms.MenuItem
        Me.SimpleAggClearColumnMenuItem = New System.Windows.Forms.MenuItem
        Me.AggregateResultsTabPage = New System.Windows.Forms.TabPage
        Me.AggregateResultGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.AggregateResultsGridContextMenu = New System.Windows.Forms.ContextMenu
        Me.AggregateResultDrilldownMenuItem = New System.Windows.Forms.MenuItem
        Me.DrillDownResultsTabPage = New System.Windows.Forms.TabPage
        Me.DrilldownResultGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.DrilldownResultGridContextMenu = New System.Windows.Forms.ContextMenu
        Me.ErrorTabPage = New System.Windows.Forms.TabPage
        Me.ErrorRichTextBox = New System.Windows.Forms.RichTextBox
        Me.RowCountTextBox = New System.Windows.Forms.TextBox
        Me.ExecutionDateTextBox = New System.Windows.Forms.TextBox
        Me.ConnectionStringTextBox = New System.Windows.Forms.TextBox
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.ExecuteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.BrowseDataSourceToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.FilterToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ChartToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DescToolStripUserControl = New Replay.ToolStripRepositoryObjectDescription
        Me.MainTabControl.SuspendLayout()
        Me.DuplicatesTabPage.SuspendLayout()
        CType(Me.CardinalityLessNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardinalityGreaterNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SimpleAggTabPage.SuspendLayout()
        CType(Me.SimpleAggGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AggregateResultsTabPage.SuspendLayout()
        CType(Me.AggregateResultGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DrillDownResultsTabPage.SuspendLayout()
        CType(Me.DrilldownResultGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ErrorTabPage.SuspendLayout()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TupleListView
        '
        Me.TupleListView.AllowDrop = True
        Me.TupleListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.TupleListView.ContextMenu = Me.TupleContextMenu
        Me.TupleListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TupleListView.FullRowSelect = True
        Me.TupleListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TupleListView.HideSelection = False
        Me.TupleListView.Location = New System.Drawing.Point(0, 0)
        Me.TupleListView.Name = "TupleListView"
        Me.TupleListView.Size = New System.Drawing.Size(554, 129)
        Me.TupleListView.SmallImageList = Me.ImageList16
        Me.TupleListView.TabIndex = 1
        Me.TupleListView.UseCompatibleStateImageBehavior = False
        Me.TupleListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Group By"
        '
        'TupleContextMenu
        '
        Me.TupleContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DeleteTupleMenuItem, Me.MenuItem2, Me.TupleClearFunctionMenuItem, Me.TupleAsciiPatternMenuItem, Me.TupleToUpperMenuItem, Me.TupleToLowerMenuItem, Me.TupleTrimWhitespaceMenuItem})
        '
        'DeleteTupleMenuItem
        '
        Me.DeleteTupleMenuItem.Index = 0
        Me.DeleteTupleMenuItem.Text = "&Delete"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'TupleClearFunctionMenuItem
        '
        Me.TupleClearFunctionMenuItem.Index = 2
        Me.TupleClearFunctionMenuItem.Text = "&Clear Function"
        '
        'TupleAsciiPatternMenuItem
        '
        Me.TupleAsciiPatternMenuItem.Index = 3
        Me.TupleAsciiPatternMenuItem.Text = "&Ascii Pattern"
        '
        'TupleToUpperMenuItem
        '
        Me.TupleToUpperMenuItem.Index = 4
        Me.TupleToUpperMenuItem.Text = "To &Upper"
        '
        'TupleToLowerMenuItem
        '
        Me.TupleToLowerMenuItem.Index = 5
        Me.TupleToLowerMenuItem.Text = "To &Lower"
        '
        'TupleTrimWhitespaceMenuItem
        '
        Me.TupleTrimWhitespaceMenuItem.Index = 6
        Me.TupleTrimWhitespaceMenuItem.Text = "Trim &Whitespace"
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.DuplicatesTabPage)
        Me.MainTabControl.Controls.Add(Me.SimpleAggTabPage)
        Me.MainTabControl.Controls.Add(Me.AggregateResultsTabPage)
        Me.MainTabControl.Controls.Add(Me.DrillDownResultsTabPage)
        Me.MainTabControl.Controls.Add(Me.ErrorTabPage)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(0, 0)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(554, 363)
        Me.MainTabControl.TabIndex = 4
        '
        'DuplicatesTabPage
        '
        Me.DuplicatesTabPage.Controls.Add(Me.Label2)
        Me.DuplicatesTabPage.Controls.Add(Me.Label7)
        Me.DuplicatesTabPage.Controls.Add(Me.Label8)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityUniqueRadioButton)
        Me.DuplicatesTabPage.Controls.Add(Me.Label6)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityLessNumericUpDown)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityGreaterNumericUpDown)
        Me.DuplicatesTabPage.Controls.Add(Me.Label5)
        Me.DuplicatesTabPage.Controls.Add(Me.Label4)
        Me.DuplicatesTabPage.Controls.Add(Me.Label3)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityRangeRadioButton)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityDuplicateRadioButton)
        Me.DuplicatesTabPage.Controls.Add(Me.CardinalityAnyRadioButton)
        Me.DuplicatesTabPage.Controls.Add(Me.CountTupleCheckBox)
        Me.DuplicatesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DuplicatesTabPage.Name = "DuplicatesTabPage"
        Me.DuplicatesTabPage.Size = New System.Drawing.Size(546, 337)
        Me.DuplicatesTabPage.TabIndex = 4
        Me.DuplicatesTabPage.Text = "Duplicates"
        '
        'Label2
        '
        Me.Label2.ImageIndex = 11
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 17
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        Me.ImageList24.Images.SetKeyName(3, "")
        Me.ImageList24.Images.SetKeyName(4, "")
        Me.ImageList24.Images.SetKeyName(5, "")
        Me.ImageList24.Images.SetKeyName(6, "")
        Me.ImageList24.Images.SetKeyName(7, "")
        Me.ImageList24.Images.SetKeyName(8, "")
        Me.ImageList24.Images.SetKeyName(9, "")
        Me.ImageList24.Images.SetKeyName(10, "")
        Me.ImageList24.Images.SetKeyName(11, "")
        Me.ImageList24.Images.SetKeyName(12, "")
        Me.ImageList24.Images.SetKeyName(13, "")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(424, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 23)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "occurrences"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.ImageIndex = 8
        Me.Label8.ImageList = Me.ImageList24
        Me.Label8.Location = New System.Drawing.Point(16, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 24)
        Me.Label8.TabIndex = 14
        '
        'CardinalityUniqueRadioButton
        '
        Me.CardinalityUniqueRadioButton.Location = New System.Drawing.Point(48, 88)
        Me.CardinalityUniqueRadioButton.Name = "CardinalityUniqueRadioButton"
        Me.CardinalityUniqueRadioButton.Size = New System.Drawing.Size(304, 24)
        Me.CardinalityUniqueRadioButton.TabIndex = 1
        Me.CardinalityUniqueRadioButton.Text = "Only values that occur once"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(240, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 23)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "and less than"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CardinalityLessNumericUpDown
        '
        Me.CardinalityLessNumericUpDown.Location = New System.Drawing.Point(328, 152)
        Me.CardinalityLessNumericUpDown.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.CardinalityLessNumericUpDown.Name = "CardinalityLessNumericUpDown"
        Me.CardinalityLessNumericUpDown.Size = New System.Drawing.Size(88, 20)
        Me.CardinalityLessNumericUpDown.TabIndex = 5
        '
        'CardinalityGreaterNumericUpDown
        '
        Me.CardinalityGreaterNumericUpDown.Location = New System.Drawing.Point(144, 152)
        Me.CardinalityGreaterNumericUpDown.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.CardinalityGreaterNumericUpDown.Name = "CardinalityGreaterNumericUpDown"
        Me.CardinalityGreaterNumericUpDown.Size = New System.Drawing.Size(88, 20)
        Me.CardinalityGreaterNumericUpDown.TabIndex = 4
        Me.CardinalityGreaterNumericUpDown.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.ImageIndex = 9
        Me.Label5.ImageList = Me.ImageList24
        Me.Label5.Location = New System.Drawing.Point(16, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.ImageIndex = 7
        Me.Label4.ImageList = Me.ImageList24
        Me.Label4.Location = New System.Drawing.Point(16, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.ImageIndex = 6
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(16, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 6
        '
        'CardinalityRangeRadioButton
        '
        Me.CardinalityRangeRadioButton.Location = New System.Drawing.Point(48, 152)
        Me.CardinalityRangeRadioButton.Name = "CardinalityRangeRadioButton"
        Me.CardinalityRangeRadioButton.Size = New System.Drawing.Size(96, 24)
        Me.CardinalityRangeRadioButton.TabIndex = 3
        Me.CardinalityRangeRadioButton.Text = "More than..."
        '
        'CardinalityDuplicateRadioButton
        '
        Me.CardinalityDuplicateRadioButton.Location = New System.Drawing.Point(48, 120)
        Me.CardinalityDuplicateRadioButton.Name = "CardinalityDuplicateRadioButton"
        Me.CardinalityDuplicateRadioButton.Size = New System.Drawing.Size(304, 24)
        Me.CardinalityDuplicateRadioButton.TabIndex = 2
        Me.CardinalityDuplicateRadioButton.Text = "Only values that occur more than once"
        '
        'CardinalityAnyRadioButton
        '
        Me.CardinalityAnyRadioButton.Checked = True
        Me.CardinalityAnyRadioButton.Location = New System.Drawing.Point(48, 56)
        Me.CardinalityAnyRadioButton.Name = "CardinalityAnyRadioButton"
        Me.CardinalityAnyRadioButton.Size = New System.Drawing.Size(304, 24)
        Me.CardinalityAnyRadioButton.TabIndex = 0
        Me.CardinalityAnyRadioButton.TabStop = True
        Me.CardinalityAnyRadioButton.Text = "No restrictions"
        '
        'CountTupleCheckBox
        '
        Me.CountTupleCheckBox.Location = New System.Drawing.Point(48, 16)
        Me.CountTupleCheckBox.Name = "CountTupleCheckBox"
        Me.CountTupleCheckBox.Size = New System.Drawing.Size(104, 24)
        Me.CountTupleCheckBox.TabIndex = 1
        Me.CountTupleCheckBox.Text = "Add Count(*)"
        '
        'SimpleAggTabPage
        '
        Me.SimpleAggTabPage.Controls.Add(Me.Label1)
        Me.SimpleAggTabPage.Controls.Add(Me.SimpleAggGrid)
        Me.SimpleAggTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SimpleAggTabPage.Name = "SimpleAggTabPage"
        Me.SimpleAggTabPage.Size = New System.Drawing.Size(546, 337)
        Me.SimpleAggTabPage.TabIndex = 1
        Me.SimpleAggTabPage.Text = "Measures"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(44, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(464, 104)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "************************* now obsolete **************************"
        '
        'SimpleAggGrid
        '
        Me.SimpleAggGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SimpleAggGrid.ContextMenu = Me.SimpleMeasuesContextMenu
        Me.SimpleAggGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.SimpleAggGrid.Images.Add(CType(resources.GetObject("SimpleAggGrid.Images"), System.Drawing.Image))
        Me.SimpleAggGrid.Location = New System.Drawing.Point(8, 32)
        Me.SimpleAggGrid.Name = "SimpleAggGrid"
        Me.SimpleAggGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.SimpleAggGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.SimpleAggGrid.PreviewInfo.ZoomFactor = 75
        Me.SimpleAggGrid.PrintInfo.PageSettings = CType(resources.GetObject("SimpleAggGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.SimpleAggGrid.Size = New System.Drawing.Size(530, 299)
        Me.SimpleAggGrid.TabIndex = 0
        Me.SimpleAggGrid.Text = "C1TrueDBGrid1"
        Me.SimpleAggGrid.PropBag = resources.GetString("SimpleAggGrid.PropBag")
        '
        'SimpleMeasuesContextMenu
        '
        Me.SimpleMeasuesContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SimpleAggSelectRowMenuItem, Me.SimpleAggSelectColumnMenuItem, Me.SimpleAggClearRowMenuItem, Me.SimpleAggClearColumnMenuItem})
        '
        'SimpleAggSelectRowMenuItem
        '
        Me.SimpleAggSelectRowMenuItem.Index = 0
        Me.SimpleAggSelectRowMenuItem.Text = "Select &Row"
        '
        'SimpleAggSelectColumnMenuItem
        '
        Me.SimpleAggSelectColumnMenuItem.Index = 1
        Me.SimpleAggSelectColumnMenuItem.Text = "Select &Column"
        '
        'SimpleAggClearRowMenuItem
        '
        Me.SimpleAggClearRowMenuItem.Index = 2
        Me.SimpleAggClearRowMenuItem.Text = "Clear Row"
        '
        'SimpleAggClearColumnMenuItem
        '
        Me.SimpleAggClearColumnMenuItem.Index = 3
        Me.SimpleAggClearColumnMenuItem.Text = "Clear Column"
        '
        'AggregateResultsTabPage
        '
        Me.AggregateResultsTabPage.Controls.Add(Me.AggregateResultGrid)
        Me.AggregateResultsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.AggregateResultsTabPage.Name = "AggregateResultsTabPage"
        Me.AggregateResultsTabPage.Size = New System.Drawing.Size(546, 337)
        Me.AggregateResultsTabPage.TabIndex = 0
        Me.AggregateResultsTabPage.Text = "Aggregates"
        '
        'AggregateResultGrid
        '
        Me.AggregateResultGrid.AllowUpdate = False
        Me.AggregateResultGrid.ContextMenu = Me.AggregateResultsGridContextMenu
        Me.AggregateResultGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.AggregateResultGrid.Images.Add(CType(resources.GetObject("AggregateResultGrid.Images"), System.Drawing.Image))
        Me.AggregateResultGrid.Location = New System.Drawing.Point(272, 32)
        Me.AggregateResultGrid.Name = "AggregateResultGrid"
        Me.AggregateResultGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.AggregateResultGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.AggregateResultGrid.PreviewInfo.ZoomFactor = 75
        Me.AggregateResultGrid.PrintInfo.PageSettings = CType(resources.GetObject("AggregateResultGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.AggregateResultGrid.Size = New System.Drawing.Size(192, 232)
        Me.AggregateResultGrid.TabIndex = 0
        Me.AggregateResultGrid.Text = "C1TrueDBGrid2"
        Me.AggregateResultGrid.PropBag = resources.GetString("AggregateResultGrid.PropBag")
        '
        'AggregateResultsGridContextMenu
        '
        Me.AggregateResultsGridContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AggregateResultDrilldownMenuItem})
        '
        'AggregateResultDrilldownMenuItem
        '
        Me.AggregateResultDrilldownMenuItem.Index = 0
        Me.AggregateResultDrilldownMenuItem.Text = "&Drilldown"
        '
        'DrillDownResultsTabPage
        '
        Me.DrillDownResultsTabPage.Controls.Add(Me.DrilldownResultGrid)
        Me.DrillDownResultsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DrillDownResultsTabPage.Name = "DrillDownResultsTabPage"
        Me.DrillDownResultsTabPage.Size = New System.Drawing.Size(546, 337)
        Me.DrillDownResultsTabPage.TabIndex = 2
        Me.DrillDownResultsTabPage.Text = "Drilldown"
        '
        'DrilldownResultGrid
        '
        Me.DrilldownResultGrid.AllowUpdate = False
        Me.DrilldownResultGrid.ContextMenu = Me.DrilldownResultGridContextMenu
        Me.DrilldownResultGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.DrilldownResultGrid.Images.Add(CType(resources.GetObject("DrilldownResultGrid.Images"), System.Drawing.Image))
        Me.DrilldownResultGrid.Location = New System.Drawing.Point(296, 40)
        Me.DrilldownResultGrid.Name = "DrilldownResultGrid"
        Me.DrilldownResultGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.DrilldownResultGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.DrilldownResultGrid.PreviewInfo.ZoomFactor = 75
        Me.DrilldownResultGrid.PrintInfo.PageSettings = CType(resources.GetObject("DrilldownResultGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.DrilldownResultGrid.Size = New System.Drawing.Size(208, 168)
        Me.DrilldownResultGrid.TabIndex = 1
        Me.DrilldownResultGrid.PropBag = resources.GetString("DrilldownResultGrid.PropBag")
        '
        'ErrorTabPage
        '
        Me.ErrorTabPage.Controls.Add(Me.ErrorRichTextBox)
        Me.ErrorTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ErrorTabPage.Name = "ErrorTabPage"
        Me.ErrorTabPage.Size = New System.Drawing.Size(546, 337)
        Me.ErrorTabPage.TabIndex = 3
        Me.ErrorTabPage.Text = "Error"
        '
        'ErrorRichTextBox
        '
        Me.ErrorRichTextBox.Location = New System.Drawing.Point(368, 16)
        Me.ErrorRichTextBox.Name = "ErrorRichTextBox"
        Me.ErrorRichTextBox.ReadOnly = True
        Me.ErrorRichTextBox.Size = New System.Drawing.Size(100, 96)
        Me.ErrorRichTextBox.TabIndex = 0
        Me.ErrorRichTextBox.Text = "No errors"
        '
        'RowCountTextBox
        '
        Me.RowCountTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowCountTextBox.Location = New System.Drawing.Point(384, 536)
        Me.RowCountTextBox.Name = "RowCountTextBox"
        Me.RowCountTextBox.ReadOnly = True
        Me.RowCountTextBox.Size = New System.Drawing.Size(176, 20)
        Me.RowCountTextBox.TabIndex = 12
        Me.RowCountTextBox.Text = "1000000/1000000 Rows 100.00%"
        Me.RowCountTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ExecutionDateTextBox
        '
        Me.ExecutionDateTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExecutionDateTextBox.Location = New System.Drawing.Point(232, 536)
        Me.ExecutionDateTextBox.Name = "ExecutionDateTextBox"
        Me.ExecutionDateTextBox.ReadOnly = True
        Me.ExecutionDateTextBox.Size = New System.Drawing.Size(152, 20)
        Me.ExecutionDateTextBox.TabIndex = 11
        '
        'ConnectionStringTextBox
        '
        Me.ConnectionStringTextBox.AllowDrop = True
        Me.ConnectionStringTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectionStringTextBox.Location = New System.Drawing.Point(0, 536)
        Me.ConnectionStringTextBox.Name = "ConnectionStringTextBox"
        Me.ConnectionStringTextBox.ReadOnly = True
        Me.ConnectionStringTextBox.Size = New System.Drawing.Size(232, 20)
        Me.ConnectionStringTextBox.TabIndex = 10
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainSplitContainer.Location = New System.Drawing.Point(3, 34)
        Me.MainSplitContainer.Name = "MainSplitContainer"
        Me.MainSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.Controls.Add(Me.TupleListView)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.MainTabControl)
        Me.MainSplitContainer.Size = New System.Drawing.Size(554, 496)
        Me.MainSplitContainer.SplitterDistance = 129
        Me.MainSplitContainer.TabIndex = 14
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExecuteToolStripButton, Me.BrowseDataSourceToolStripButton1, Me.FilterToolStripButton, Me.ChartToolStripButton, Me.DescToolStripUserControl})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(560, 31)
        Me.MainToolStrip.TabIndex = 15
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'ExecuteToolStripButton
        '
        Me.ExecuteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExecuteToolStripButton.Image = My.Resources.Resources.media_play_green
        Me.ExecuteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExecuteToolStripButton.Name = "ExecuteToolStripButton"
        Me.ExecuteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ExecuteToolStripButton.Text = "ToolStripButton1"
        Me.ExecuteToolStripButton.ToolTipText = "Execute"
        '
        'BrowseDataSourceToolStripButton1
        '
        Me.BrowseDataSourceToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BrowseDataSourceToolStripButton1.Image = My.Resources.Resources.data_view
        Me.BrowseDataSourceToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BrowseDataSourceToolStripButton1.Name = "BrowseDataSourceToolStripButton1"
        Me.BrowseDataSourceToolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.BrowseDataSourceToolStripButton1.Text = "ToolStripButton1"
        Me.BrowseDataSourceToolStripButton1.ToolTipText = "Browse Data Source"
        '
        'FilterToolStripButton
        '
        Me.FilterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilterToolStripButton.Image = My.Resources.Resources.colors
        Me.FilterToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FilterToolStripButton.Name = "FilterToolStripButton"
        Me.FilterToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.FilterToolStripButton.Text = "ToolStripButton1"
        Me.FilterToolStripButton.ToolTipText = "Filter"
        '
        'ChartToolStripButton
        '
        Me.ChartToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChartToolStripButton.Image = My.Resources.Resources.chart
        Me.ChartToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ChartToolStripButton.Name = "ChartToolStripButton"
        Me.ChartToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ChartToolStripButton.Text = "ToolStripButton1"
        Me.ChartToolStripButton.ToolTipText = "Chart"
        '
        'DescToolStripUserControl
        '
        Me.DescToolStripUserControl.Name = "DescToolStripUserControl"
        Me.DescToolStripUserControl.Object = Nothing
        Me.DescToolStripUserControl.Size = New System.Drawing.Size(164, 28)
        Me.DescToolStripUserControl.Text = "ToolStripRepositoryObjectDescription1"
        '
        'LOVUserControl
        '
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Controls.Add(Me.RowCountTextBox)
        Me.Controls.Add(Me.ExecutionDateTextBox)
        Me.Controls.Add(Me.ConnectionStringTextBox)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "LOVUserControl"
        Me.Size = New System.Drawing.Size(560, 560)
        Me.MainTabControl.ResumeLayout(False)
        Me.DuplicatesTabPage.ResumeLayout(False)
        CType(Me.CardinalityLessNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardinalityGreaterNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SimpleAggTabPage.ResumeLayout(False)
        CType(Me.SimpleAggGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AggregateResultsTabPage.ResumeLayout(False)
        CType(Me.AggregateResultGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DrillDownResultsTabPage.ResumeLayout(False)
        CType(Me.DrilldownResultGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ErrorTabPage.ResumeLayout(False)
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        Me.MainSplitContainer.ResumeLayout(False)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
