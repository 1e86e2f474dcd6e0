<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatasetComparisonForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents SourceLeftDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceRightDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftColumnsListView As System.Windows.Forms.ListView
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents RightColumnsListView As System.Windows.Forms.ListView
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents EqualPanel As System.Windows.Forms.Panel
    Friend WithEvents ExecutionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BottomTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents LeftSourceLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents RightSourceLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SplitterPanel As System.Windows.Forms.Panel
    Friend WithEvents HSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ComparisonGridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ComparisonAddItem As System.Windows.Forms.MenuItem
    Friend WithEvents ComparisonEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ComparisonDeleteMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ComparisonPanel As System.Windows.Forms.Panel
    Friend WithEvents ComparisonEditorPanel As System.Windows.Forms.Panel
    Friend WithEvents ComparisonListView As System.Windows.Forms.ListView
    Friend WithEvents VennPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents AddToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DescUserControl As RepositoryObjectDescUserControl
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IgnoreDuplicatesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExecuteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WizzardToolStripButton As System.Windows.Forms.ToolStripButton
<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatasetComparisonForm))
        Me.Label3 = New System.Windows.Forms.Label
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.SourceLeftDescTextBox = New System.Windows.Forms.TextBox
        Me.SourceRightDescTextBox = New System.Windows.Forms.TextBox
        Me.LeftColumnsListView = New System.Windows.Forms.ListView
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.RightColumnsListView = New System.Windows.Forms.ListView
        Me.LeftPanel = New System.Windows.Forms.Panel
        Me.LeftSourceLinkLabel = New System.Windows.Forms.LinkLabel
        Me.RightPanel = New System.Windows.Forms.Panel
        Me.RightSourceLinkLabel = New System.Windows.Forms.LinkLabel
        Me.EqualPanel = New System.Windows.Forms.Panel
        Me.BottomTabControl = New System.Windows.Forms.TabControl
        Me.ExecutionTabPage = New System.Windows.Forms.TabPage
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.AddToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.WizzardToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.IgnoreDuplicatesToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ExecuteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ComparisonEditorPanel = New System.Windows.Forms.Panel
        Me.ComparisonPanel = New System.Windows.Forms.Panel
        Me.ComparisonListView = New System.Windows.Forms.ListView
        Me.ResultsTabPage = New System.Windows.Forms.TabPage
        Me.VennPanel = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComparisonGridContextMenu = New System.Windows.Forms.ContextMenu
        Me.ComparisonAddItem = New System.Windows.Forms.MenuItem
        Me.ComparisonEditMenuItem = New System.Windows.Forms.MenuItem
        Me.ComparisonDeleteMenuItem = New System.Windows.Forms.MenuItem
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SplitterPanel = New System.Windows.Forms.Panel
        Me.HSplitter = New System.Windows.Forms.Splitter
        Me.DescUserControl = New Replay.RepositoryObjectDescUserControl
        Me.LeftPanel.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.EqualPanel.SuspendLayout()
        Me.BottomTabControl.SuspendLayout()
        Me.ExecutionTabPage.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ComparisonPanel.SuspendLayout()
        Me.ResultsTabPage.SuspendLayout()
        Me.SplitterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(448, 23)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Click to display an individual result"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        Me.ImageList24.Images.SetKeyName(3, "")
        '
        'SourceLeftDescTextBox
        '
        Me.SourceLeftDescTextBox.AllowDrop = True
        Me.SourceLeftDescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceLeftDescTextBox.Location = New System.Drawing.Point(104, 8)
        Me.SourceLeftDescTextBox.Name = "SourceLeftDescTextBox"
        Me.SourceLeftDescTextBox.ReadOnly = True
        Me.SourceLeftDescTextBox.Size = New System.Drawing.Size(72, 20)
        Me.SourceLeftDescTextBox.TabIndex = 43
        '
        'SourceRightDescTextBox
        '
        Me.SourceRightDescTextBox.AllowDrop = True
        Me.SourceRightDescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceRightDescTextBox.Location = New System.Drawing.Point(112, 8)
        Me.SourceRightDescTextBox.Name = "SourceRightDescTextBox"
        Me.SourceRightDescTextBox.ReadOnly = True
        Me.SourceRightDescTextBox.Size = New System.Drawing.Size(80, 20)
        Me.SourceRightDescTextBox.TabIndex = 44
        '
        'LeftColumnsListView
        '
        Me.LeftColumnsListView.AllowDrop = True
        Me.LeftColumnsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LeftColumnsListView.Location = New System.Drawing.Point(0, 40)
        Me.LeftColumnsListView.Name = "LeftColumnsListView"
        Me.LeftColumnsListView.Size = New System.Drawing.Size(176, 88)
        Me.LeftColumnsListView.SmallImageList = Me.ImageList16
        Me.LeftColumnsListView.TabIndex = 54
        Me.LeftColumnsListView.UseCompatibleStateImageBehavior = False
        Me.LeftColumnsListView.View = System.Windows.Forms.View.Details
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "window_warning.ico")
        '
        'RightColumnsListView
        '
        Me.RightColumnsListView.AllowDrop = True
        Me.RightColumnsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RightColumnsListView.Location = New System.Drawing.Point(8, 40)
        Me.RightColumnsListView.Name = "RightColumnsListView"
        Me.RightColumnsListView.Size = New System.Drawing.Size(184, 96)
        Me.RightColumnsListView.SmallImageList = Me.ImageList16
        Me.RightColumnsListView.TabIndex = 55
        Me.RightColumnsListView.UseCompatibleStateImageBehavior = False
        Me.RightColumnsListView.View = System.Windows.Forms.View.Details
        '
        'LeftPanel
        '
        Me.LeftPanel.Controls.Add(Me.SourceLeftDescTextBox)
        Me.LeftPanel.Controls.Add(Me.LeftColumnsListView)
        Me.LeftPanel.Controls.Add(Me.LeftSourceLinkLabel)
        Me.LeftPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(184, 136)
        Me.LeftPanel.TabIndex = 58
        '
        'LeftSourceLinkLabel
        '
        Me.LeftSourceLinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LeftSourceLinkLabel.ImageIndex = 1
        Me.LeftSourceLinkLabel.ImageList = Me.ImageList24
        Me.LeftSourceLinkLabel.Location = New System.Drawing.Point(8, 8)
        Me.LeftSourceLinkLabel.Name = "LeftSourceLinkLabel"
        Me.LeftSourceLinkLabel.Size = New System.Drawing.Size(88, 23)
        Me.LeftSourceLinkLabel.TabIndex = 60
        Me.LeftSourceLinkLabel.TabStop = True
        Me.LeftSourceLinkLabel.Text = "Left Source"
        Me.LeftSourceLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RightPanel
        '
        Me.RightPanel.BackColor = System.Drawing.SystemColors.Control
        Me.RightPanel.Controls.Add(Me.SourceRightDescTextBox)
        Me.RightPanel.Controls.Add(Me.RightColumnsListView)
        Me.RightPanel.Controls.Add(Me.RightSourceLinkLabel)
        Me.RightPanel.Location = New System.Drawing.Point(248, 0)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(192, 144)
        Me.RightPanel.TabIndex = 59
        '
        'RightSourceLinkLabel
        '
        Me.RightSourceLinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RightSourceLinkLabel.ImageIndex = 1
        Me.RightSourceLinkLabel.ImageList = Me.ImageList24
        Me.RightSourceLinkLabel.Location = New System.Drawing.Point(8, 8)
        Me.RightSourceLinkLabel.Name = "RightSourceLinkLabel"
        Me.RightSourceLinkLabel.Size = New System.Drawing.Size(96, 23)
        Me.RightSourceLinkLabel.TabIndex = 61
        Me.RightSourceLinkLabel.TabStop = True
        Me.RightSourceLinkLabel.Text = "Right Source"
        Me.RightSourceLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EqualPanel
        '
        Me.EqualPanel.Controls.Add(Me.LeftPanel)
        Me.EqualPanel.Controls.Add(Me.RightPanel)
        Me.EqualPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.EqualPanel.Location = New System.Drawing.Point(0, 0)
        Me.EqualPanel.Name = "EqualPanel"
        Me.EqualPanel.Size = New System.Drawing.Size(660, 184)
        Me.EqualPanel.TabIndex = 60
        '
        'BottomTabControl
        '
        Me.BottomTabControl.Controls.Add(Me.ExecutionTabPage)
        Me.BottomTabControl.Controls.Add(Me.ResultsTabPage)
        Me.BottomTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BottomTabControl.Location = New System.Drawing.Point(0, 187)
        Me.BottomTabControl.Name = "BottomTabControl"
        Me.BottomTabControl.SelectedIndex = 0
        Me.BottomTabControl.Size = New System.Drawing.Size(660, 309)
        Me.BottomTabControl.TabIndex = 63
        '
        'ExecutionTabPage
        '
        Me.ExecutionTabPage.Controls.Add(Me.ToolStrip1)
        Me.ExecutionTabPage.Controls.Add(Me.ComparisonEditorPanel)
        Me.ExecutionTabPage.Controls.Add(Me.ComparisonPanel)
        Me.ExecutionTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ExecutionTabPage.Name = "ExecutionTabPage"
        Me.ExecutionTabPage.Size = New System.Drawing.Size(652, 283)
        Me.ExecutionTabPage.TabIndex = 0
        Me.ExecutionTabPage.Text = "Execution"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripButton, Me.DeleteToolStripButton, Me.WizzardToolStripButton, Me.ToolStripSeparator2, Me.IgnoreDuplicatesToolStripButton, Me.ExecuteToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(652, 31)
        Me.ToolStrip1.TabIndex = 67
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'AddToolStripButton
        '
        Me.AddToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddToolStripButton.Image = My.Resources.Resources.add2
        Me.AddToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddToolStripButton.Name = "AddToolStripButton"
        Me.AddToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.AddToolStripButton.Text = "ToolStripButton1"
        Me.AddToolStripButton.ToolTipText = "Add comparison"
        '
        'DeleteToolStripButton
        '
        Me.DeleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteToolStripButton.Image = My.Resources.Resources.delete2
        Me.DeleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteToolStripButton.Name = "DeleteToolStripButton"
        Me.DeleteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.DeleteToolStripButton.Text = "ToolStripButton1"
        Me.DeleteToolStripButton.ToolTipText = "Remove comparison"
        '
        'WizzardToolStripButton
        '
        Me.WizzardToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WizzardToolStripButton.Image = My.Resources.Resources.magic_wand
        Me.WizzardToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.WizzardToolStripButton.Name = "WizzardToolStripButton"
        Me.WizzardToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.WizzardToolStripButton.Text = "ToolStripButton1"
        Me.WizzardToolStripButton.ToolTipText = "Guess comparison columns"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'IgnoreDuplicatesToolStripButton
        '
        Me.IgnoreDuplicatesToolStripButton.CheckOnClick = True
        Me.IgnoreDuplicatesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IgnoreDuplicatesToolStripButton.Image = CType(resources.GetObject("IgnoreDuplicatesToolStripButton.Image"), System.Drawing.Image)
        Me.IgnoreDuplicatesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IgnoreDuplicatesToolStripButton.Name = "IgnoreDuplicatesToolStripButton"
        Me.IgnoreDuplicatesToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.IgnoreDuplicatesToolStripButton.Text = "ToolStripButton1"
        Me.IgnoreDuplicatesToolStripButton.ToolTipText = "Ignore Duplicates"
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
        'ComparisonEditorPanel
        '
        Me.ComparisonEditorPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComparisonEditorPanel.Location = New System.Drawing.Point(8, 169)
        Me.ComparisonEditorPanel.Name = "ComparisonEditorPanel"
        Me.ComparisonEditorPanel.Size = New System.Drawing.Size(636, 111)
        Me.ComparisonEditorPanel.TabIndex = 66
        '
        'ComparisonPanel
        '
        Me.ComparisonPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComparisonPanel.Controls.Add(Me.ComparisonListView)
        Me.ComparisonPanel.Location = New System.Drawing.Point(8, 34)
        Me.ComparisonPanel.Name = "ComparisonPanel"
        Me.ComparisonPanel.Size = New System.Drawing.Size(633, 129)
        Me.ComparisonPanel.TabIndex = 65
        '
        'ComparisonListView
        '
        Me.ComparisonListView.ContextMenu = Me.ComparisonGridContextMenu
        Me.ComparisonListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComparisonListView.FullRowSelect = True
        Me.ComparisonListView.HideSelection = False
        Me.ComparisonListView.Location = New System.Drawing.Point(0, 0)
        Me.ComparisonListView.MultiSelect = False
        Me.ComparisonListView.Name = "ComparisonListView"
        Me.ComparisonListView.Size = New System.Drawing.Size(633, 129)
        Me.ComparisonListView.SmallImageList = Me.ImageList16
        Me.ComparisonListView.TabIndex = 0
        Me.ComparisonListView.UseCompatibleStateImageBehavior = False
        Me.ComparisonListView.View = System.Windows.Forms.View.Details
        '
        'ResultsTabPage
        '
        Me.ResultsTabPage.Controls.Add(Me.VennPanel)
        Me.ResultsTabPage.Controls.Add(Me.Label4)
        Me.ResultsTabPage.Controls.Add(Me.Label3)
        Me.ResultsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ResultsTabPage.Name = "ResultsTabPage"
        Me.ResultsTabPage.Size = New System.Drawing.Size(652, 283)
        Me.ResultsTabPage.TabIndex = 1
        Me.ResultsTabPage.Text = "Results"
        '
        'VennPanel
        '
        Me.VennPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VennPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.VennPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VennPanel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.VennPanel.Location = New System.Drawing.Point(8, 32)
        Me.VennPanel.Name = "VennPanel"
        Me.VennPanel.Size = New System.Drawing.Size(633, 241)
        Me.VennPanel.TabIndex = 78
        '
        'Label4
        '
        Me.Label4.ImageIndex = 2
        Me.Label4.ImageList = Me.ImageList24
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 75
        '
        'ComparisonGridContextMenu
        '
        Me.ComparisonGridContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ComparisonAddItem, Me.ComparisonEditMenuItem, Me.ComparisonDeleteMenuItem})
        '
        'ComparisonAddItem
        '
        Me.ComparisonAddItem.Index = 0
        Me.ComparisonAddItem.Text = "Add ..."
        '
        'ComparisonEditMenuItem
        '
        Me.ComparisonEditMenuItem.Index = 1
        Me.ComparisonEditMenuItem.Text = "Edit ..."
        '
        'ComparisonDeleteMenuItem
        '
        Me.ComparisonDeleteMenuItem.Index = 2
        Me.ComparisonDeleteMenuItem.Text = "Delete"
        '
        'ProgressTimer
        '
        Me.ProgressTimer.Interval = 1000
        '
        'SplitterPanel
        '
        Me.SplitterPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitterPanel.Controls.Add(Me.BottomTabControl)
        Me.SplitterPanel.Controls.Add(Me.HSplitter)
        Me.SplitterPanel.Controls.Add(Me.EqualPanel)
        Me.SplitterPanel.Location = New System.Drawing.Point(0, 40)
        Me.SplitterPanel.Name = "SplitterPanel"
        Me.SplitterPanel.Size = New System.Drawing.Size(660, 496)
        Me.SplitterPanel.TabIndex = 64
        '
        'HSplitter
        '
        Me.HSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSplitter.Location = New System.Drawing.Point(0, 184)
        Me.HSplitter.Name = "HSplitter"
        Me.HSplitter.Size = New System.Drawing.Size(660, 3)
        Me.HSplitter.TabIndex = 64
        Me.HSplitter.TabStop = False
        '
        'DescUserControl
        '
        Me.DescUserControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescUserControl.Location = New System.Drawing.Point(0, 7)
        Me.DescUserControl.MinimumSize = New System.Drawing.Size(164, 25)
        Me.DescUserControl.Name = "DescUserControl"
        Me.DescUserControl.Object = Nothing
        Me.DescUserControl.Size = New System.Drawing.Size(660, 25)
        Me.DescUserControl.TabIndex = 65
        '
        'DatasetComparisonForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(660, 533)
        Me.Controls.Add(Me.DescUserControl)
        Me.Controls.Add(Me.SplitterPanel)
        Me.Name = "DatasetComparisonForm"
        Me.Text = "Dataset Comparison"
        Me.LeftPanel.ResumeLayout(False)
        Me.LeftPanel.PerformLayout()
        Me.RightPanel.ResumeLayout(False)
        Me.RightPanel.PerformLayout()
        Me.EqualPanel.ResumeLayout(False)
        Me.BottomTabControl.ResumeLayout(False)
        Me.ExecutionTabPage.ResumeLayout(False)
        Me.ExecutionTabPage.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ComparisonPanel.ResumeLayout(False)
        Me.ResultsTabPage.ResumeLayout(False)
        Me.SplitterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
