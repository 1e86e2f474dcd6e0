Partial Class SqlCommandControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ConnectionStringTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ResultsDataGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ResultsDataGridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ExecutionDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RowCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ExecuteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BackToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ForwardToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DisplayColsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BrowseDataSourceToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilterToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChartToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RepositoryObjectDescriptionToolStripItem As Replay.ToolStripRepositoryObjectDescription
    Friend WithEvents CommandRichTextBox As CitrusWindowsControlLib.IgnorantRichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SqlCommandControl))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ConnectionStringTextBox = New System.Windows.Forms.TextBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ResultsDataGridContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ErrorRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.ResultsDataGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.CommandRichTextBox = New CitrusWindowsControlLib.IgnorantRichTextBox()
        Me.ExecutionDateTextBox = New System.Windows.Forms.TextBox()
        Me.RowCountTextBox = New System.Windows.Forms.TextBox()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ExecuteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BackToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ForwardToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisplayColsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.BrowseDataSourceToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.FilterToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ChartToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RepositoryObjectDescriptionToolStripItem = New Replay.ToolStripRepositoryObjectDescription()
        Me.MainPanel.SuspendLayout()
        CType(Me.ResultsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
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
        '
        'ConnectionStringTextBox
        '
        Me.ConnectionStringTextBox.AllowDrop = True
        Me.ConnectionStringTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectionStringTextBox.Location = New System.Drawing.Point(0, 512)
        Me.ConnectionStringTextBox.Name = "ConnectionStringTextBox"
        Me.ConnectionStringTextBox.ReadOnly = True
        Me.ConnectionStringTextBox.Size = New System.Drawing.Size(256, 20)
        Me.ConnectionStringTextBox.TabIndex = 1
        '
        'ErrorRichTextBox
        '
        Me.ErrorRichTextBox.Location = New System.Drawing.Point(304, 288)
        Me.ErrorRichTextBox.Name = "ErrorRichTextBox"
        Me.ErrorRichTextBox.Size = New System.Drawing.Size(100, 96)
        Me.ErrorRichTextBox.TabIndex = 2
        Me.ErrorRichTextBox.Text = "Error message box"
        '
        'MainPanel
        '
        Me.MainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainPanel.Controls.Add(Me.ErrorRichTextBox)
        Me.MainPanel.Controls.Add(Me.ResultsDataGrid)
        Me.MainPanel.Controls.Add(Me.VSplitter)
        Me.MainPanel.Controls.Add(Me.CommandRichTextBox)
        Me.MainPanel.Location = New System.Drawing.Point(0, 34)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(600, 478)
        Me.MainPanel.TabIndex = 0
        '
        'ResultsDataGrid
        '
        Me.ResultsDataGrid.AllowHorizontalSplit = True
        Me.ResultsDataGrid.AllowUpdate = False
        Me.ResultsDataGrid.AllowVerticalSplit = True
        Me.ResultsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResultsDataGrid.ContextMenu = Me.ResultsDataGridContextMenu
        Me.ResultsDataGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.ResultsDataGrid.Images.Add(CType(resources.GetObject("ResultsDataGrid.Images"), System.Drawing.Image))
        Me.ResultsDataGrid.Location = New System.Drawing.Point(40, 192)
        Me.ResultsDataGrid.Name = "ResultsDataGrid"
        Me.ResultsDataGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.ResultsDataGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.ResultsDataGrid.PreviewInfo.ZoomFactor = 75.0R
        Me.ResultsDataGrid.PrintInfo.PageSettings = CType(resources.GetObject("ResultsDataGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.ResultsDataGrid.Size = New System.Drawing.Size(248, 222)
        Me.ResultsDataGrid.TabIndex = 1
        Me.ResultsDataGrid.Text = "C1TrueDBGrid1"
        Me.ResultsDataGrid.PropBag = resources.GetString("ResultsDataGrid.PropBag")
        '
        'VSplitter
        '
        Me.VSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.VSplitter.Location = New System.Drawing.Point(0, 122)
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.Size = New System.Drawing.Size(600, 3)
        Me.VSplitter.TabIndex = 26
        Me.VSplitter.TabStop = False
        '
        'CommandRichTextBox
        '
        Me.CommandRichTextBox.AllowDrop = True
        Me.CommandRichTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CommandRichTextBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me.CommandRichTextBox.Name = "CommandRichTextBox"
        Me.CommandRichTextBox.Size = New System.Drawing.Size(600, 122)
        Me.CommandRichTextBox.TabIndex = 25
        Me.CommandRichTextBox.Text = "select "
        '
        'ExecutionDateTextBox
        '
        Me.ExecutionDateTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExecutionDateTextBox.Location = New System.Drawing.Point(256, 512)
        Me.ExecutionDateTextBox.Name = "ExecutionDateTextBox"
        Me.ExecutionDateTextBox.ReadOnly = True
        Me.ExecutionDateTextBox.Size = New System.Drawing.Size(160, 20)
        Me.ExecutionDateTextBox.TabIndex = 2
        '
        'RowCountTextBox
        '
        Me.RowCountTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowCountTextBox.Location = New System.Drawing.Point(424, 512)
        Me.RowCountTextBox.Name = "RowCountTextBox"
        Me.RowCountTextBox.ReadOnly = True
        Me.RowCountTextBox.Size = New System.Drawing.Size(176, 20)
        Me.RowCountTextBox.TabIndex = 3
        Me.RowCountTextBox.Text = "Rows"
        Me.RowCountTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExecuteToolStripButton, Me.ToolStripSeparator1, Me.BackToolStripButton, Me.ForwardToolStripButton, Me.ToolStripSeparator2, Me.DisplayColsToolStripButton, Me.BrowseDataSourceToolStripButton, Me.FilterToolStripButton, Me.ChartToolStripButton, Me.RepositoryObjectDescriptionToolStripItem})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(600, 31)
        Me.MainToolStrip.TabIndex = 26
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'ExecuteToolStripButton
        '
        Me.ExecuteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExecuteToolStripButton.Image = Global.Replay.My.Resources.Resources.media_play_green
        Me.ExecuteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExecuteToolStripButton.Name = "ExecuteToolStripButton"
        Me.ExecuteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ExecuteToolStripButton.Text = "Execute"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'BackToolStripButton
        '
        Me.BackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BackToolStripButton.Image = Global.Replay.My.Resources.Resources.nav_left_green
        Me.BackToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackToolStripButton.Name = "BackToolStripButton"
        Me.BackToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.BackToolStripButton.Text = "Back"
        '
        'ForwardToolStripButton
        '
        Me.ForwardToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ForwardToolStripButton.Image = Global.Replay.My.Resources.Resources.nav_right_green
        Me.ForwardToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ForwardToolStripButton.Name = "ForwardToolStripButton"
        Me.ForwardToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ForwardToolStripButton.Text = "Next"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'DisplayColsToolStripButton
        '
        Me.DisplayColsToolStripButton.Checked = True
        Me.DisplayColsToolStripButton.CheckOnClick = True
        Me.DisplayColsToolStripButton.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DisplayColsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DisplayColsToolStripButton.Image = Global.Replay.My.Resources.Resources.layout_vertical
        Me.DisplayColsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DisplayColsToolStripButton.Name = "DisplayColsToolStripButton"
        Me.DisplayColsToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.DisplayColsToolStripButton.Text = "Auto Size Columns"
        '
        'BrowseDataSourceToolStripButton
        '
        Me.BrowseDataSourceToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BrowseDataSourceToolStripButton.Image = Global.Replay.My.Resources.Resources.data_view
        Me.BrowseDataSourceToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BrowseDataSourceToolStripButton.Name = "BrowseDataSourceToolStripButton"
        Me.BrowseDataSourceToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.BrowseDataSourceToolStripButton.Text = "Browse Data Source"
        '
        'FilterToolStripButton
        '
        Me.FilterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilterToolStripButton.Image = Global.Replay.My.Resources.Resources.colors
        Me.FilterToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FilterToolStripButton.Name = "FilterToolStripButton"
        Me.FilterToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.FilterToolStripButton.Text = "Filter"
        '
        'ChartToolStripButton
        '
        Me.ChartToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChartToolStripButton.Image = Global.Replay.My.Resources.Resources.chart
        Me.ChartToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ChartToolStripButton.Name = "ChartToolStripButton"
        Me.ChartToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ChartToolStripButton.Text = "Chart"
        '
        'RepositoryObjectDescriptionToolStripItem
        '
        Me.RepositoryObjectDescriptionToolStripItem.Name = "RepositoryObjectDescriptionToolStripItem"
        Me.RepositoryObjectDescriptionToolStripItem.Object = Nothing
        Me.RepositoryObjectDescriptionToolStripItem.Size = New System.Drawing.Size(164, 28)
        Me.RepositoryObjectDescriptionToolStripItem.Text = "ToolStripRepositoryObjectDescription1"
        '
        'SqlCommandControl
        '
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.RowCountTextBox)
        Me.Controls.Add(Me.ExecutionDateTextBox)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.ConnectionStringTextBox)
        Me.Name = "SqlCommandControl"
        Me.Size = New System.Drawing.Size(600, 536)
        Me.MainPanel.ResumeLayout(False)
        CType(Me.ResultsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
