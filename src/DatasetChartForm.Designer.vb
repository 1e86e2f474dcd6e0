Partial Class DatasetChartForm
    Inherits System.Windows.Forms.Form

    '''<summary>
    ''' Clean up any resources being used.
    '''</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ChartContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ChartClearRegionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ChartSelectRowsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ShowPropertiesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DataSeriesPanel As System.Windows.Forms.Panel
    Friend WithEvents PropertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents SaveImageFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ChartTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RenderToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RepositoryObjectDescriptionToolStripItem As Replay.ToolStripRepositoryObjectDescription
    Friend WithEvents ChartTypeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents LegendsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExecuteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CancelZoomPanMenuItem As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatasetChartForm))
        Me.Chart = New C1.Win.C1Chart.C1Chart
        Me.ChartContextMenu = New System.Windows.Forms.ContextMenu
        Me.ChartSelectRowsMenuItem = New System.Windows.Forms.MenuItem
        Me.ChartClearRegionMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.ShowPropertiesMenuItem = New System.Windows.Forms.MenuItem
        Me.CancelZoomPanMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.PropertiesPanel = New System.Windows.Forms.Panel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.RenderToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ChartTypeToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.ExecuteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.LegendsToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ChartTreeView = New System.Windows.Forms.TreeView
        Me.DataSeriesPanel = New System.Windows.Forms.Panel
        Me.SaveImageFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.RepositoryObjectDescriptionToolStripItem = New Replay.ToolStripRepositoryObjectDescription
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PropertiesPanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart
        '
        Me.Chart.AllowDrop = True
        Me.Chart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Chart.AutoScroll = True
        Me.Chart.ContextMenu = Me.ChartContextMenu
        Me.Chart.Interaction.Enabled = True
        Me.Chart.Location = New System.Drawing.Point(536, 16)
        Me.Chart.Name = "Chart"
        Me.Chart.PropBag = resources.GetString("Chart.PropBag")
        Me.Chart.Size = New System.Drawing.Size(184, 236)
        Me.Chart.TabIndex = 0
        Me.Chart.ToolTip.Enabled = True
        '
        'ChartContextMenu
        '
        Me.ChartContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ChartSelectRowsMenuItem, Me.ChartClearRegionMenuItem, Me.MenuItem1, Me.ShowPropertiesMenuItem, Me.CancelZoomPanMenuItem})
        '
        'ChartSelectRowsMenuItem
        '
        Me.ChartSelectRowsMenuItem.Index = 0
        Me.ChartSelectRowsMenuItem.Text = "Highlight Source Rows"
        '
        'ChartClearRegionMenuItem
        '
        Me.ChartClearRegionMenuItem.Index = 1
        Me.ChartClearRegionMenuItem.Text = "Hide Selection Region"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'ShowPropertiesMenuItem
        '
        Me.ShowPropertiesMenuItem.Index = 3
        Me.ShowPropertiesMenuItem.Text = "Show Properties"
        '
        'CancelZoomPanMenuItem
        '
        Me.CancelZoomPanMenuItem.Index = 4
        Me.CancelZoomPanMenuItem.Text = "Cancel &Zoom/Pan"
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "pencil.png")
        Me.ImageList16.Images.SetKeyName(2, "line-chart.ico")
        '
        'PropertiesPanel
        '
        Me.PropertiesPanel.Controls.Add(Me.ToolStrip1)
        Me.PropertiesPanel.Controls.Add(Me.ChartTreeView)
        Me.PropertiesPanel.Controls.Add(Me.DataSeriesPanel)
        Me.PropertiesPanel.Location = New System.Drawing.Point(32, 16)
        Me.PropertiesPanel.Name = "PropertiesPanel"
        Me.PropertiesPanel.Size = New System.Drawing.Size(402, 424)
        Me.PropertiesPanel.TabIndex = 18
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStripButton, Me.RenderToolStripButton, Me.ChartTypeToolStripDropDownButton, Me.ExecuteToolStripButton, Me.LegendsToolStripButton, Me.RepositoryObjectDescriptionToolStripItem})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(402, 31)
        Me.ToolStrip1.TabIndex = 20
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = My.Resources.Resources.disk_blue
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SaveToolStripButton.Text = "ToolStripButton1"
        Me.SaveToolStripButton.ToolTipText = "Save"
        '
        'RenderToolStripButton
        '
        Me.RenderToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RenderToolStripButton.Image = My.Resources.Resources.photo_scenery
        Me.RenderToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RenderToolStripButton.Name = "RenderToolStripButton"
        Me.RenderToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.RenderToolStripButton.Text = "ToolStripButton1"
        Me.RenderToolStripButton.ToolTipText = "Save Image"
        '
        'ChartTypeToolStripDropDownButton
        '
        Me.ChartTypeToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChartTypeToolStripDropDownButton.Image = My.Resources.Resources.chart
        Me.ChartTypeToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ChartTypeToolStripDropDownButton.Name = "ChartTypeToolStripDropDownButton"
        Me.ChartTypeToolStripDropDownButton.Size = New System.Drawing.Size(37, 28)
        Me.ChartTypeToolStripDropDownButton.Text = "ToolStripDropDownButton1"
        Me.ChartTypeToolStripDropDownButton.ToolTipText = "Chart Type"
        '
        'ExecuteToolStripButton
        '
        Me.ExecuteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExecuteToolStripButton.Image = My.Resources.Resources.media_play_green
        Me.ExecuteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExecuteToolStripButton.Name = "ExecuteToolStripButton"
        Me.ExecuteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ExecuteToolStripButton.Text = "ToolStripButton1"
        Me.ExecuteToolStripButton.ToolTipText = "Map and execute"
        '
        'LegendsToolStripButton
        '
        Me.LegendsToolStripButton.CheckOnClick = True
        Me.LegendsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LegendsToolStripButton.Image = My.Resources.Resources.note_pinned
        Me.LegendsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LegendsToolStripButton.Name = "LegendsToolStripButton"
        Me.LegendsToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.LegendsToolStripButton.Text = "ToolStripButton1"
        Me.LegendsToolStripButton.ToolTipText = "Legends"
        '
        'ChartTreeView
        '
        Me.ChartTreeView.AllowDrop = True
        Me.ChartTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ChartTreeView.HideSelection = False
        Me.ChartTreeView.ImageIndex = 0
        Me.ChartTreeView.ImageList = Me.ImageList16
        Me.ChartTreeView.Location = New System.Drawing.Point(0, 34)
        Me.ChartTreeView.Name = "ChartTreeView"
        Me.ChartTreeView.SelectedImageIndex = 0
        Me.ChartTreeView.Size = New System.Drawing.Size(402, 233)
        Me.ChartTreeView.TabIndex = 17
        '
        'DataSeriesPanel
        '
        Me.DataSeriesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataSeriesPanel.AutoScroll = True
        Me.DataSeriesPanel.Location = New System.Drawing.Point(3, 273)
        Me.DataSeriesPanel.Name = "DataSeriesPanel"
        Me.DataSeriesPanel.Size = New System.Drawing.Size(396, 148)
        Me.DataSeriesPanel.TabIndex = 15
        '
        'RepositoryObjectDescriptionToolStripItem
        '
        Me.RepositoryObjectDescriptionToolStripItem.Name = "RepositoryObjectDescriptionToolStripItem"
        Me.RepositoryObjectDescriptionToolStripItem.Object = Nothing
        Me.RepositoryObjectDescriptionToolStripItem.Size = New System.Drawing.Size(237, 28)
        Me.RepositoryObjectDescriptionToolStripItem.Text = "ToolStripRepositoryObjectDescription1"
        '
        'DatasetChartForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(736, 449)
        Me.Controls.Add(Me.Chart)
        Me.Controls.Add(Me.PropertiesPanel)
        Me.Name = "DatasetChartForm"
        Me.Text = "New Chart"
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PropertiesPanel.ResumeLayout(False)
        Me.PropertiesPanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
