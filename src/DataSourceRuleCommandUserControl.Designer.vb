<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSourceRuleCommandUserControl
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing Then
        If Not (components Is Nothing) Then
          components.Dispose()
        End If
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceRuleCommandUserControl))
    Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
    Me.TabControl = New System.Windows.Forms.TabControl
    Me.ResultTabPage = New System.Windows.Forms.TabPage
    Me.Grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Me.CommandTextTabPage = New System.Windows.Forms.TabPage
    Me.CommandTextRichTextBox = New System.Windows.Forms.RichTextBox
    Me.StatusStrip = New System.Windows.Forms.StatusStrip
    Me.RowCountToolStripLabel = New System.Windows.Forms.ToolStripStatusLabel
    Me.MainToolStrip = New System.Windows.Forms.ToolStrip
    Me.ExecuteToolStripButton = New System.Windows.Forms.ToolStripButton
    Me.DescToolStripItem = New Replay.ToolStripRepositoryObjectDescription
    Me.TabControl.SuspendLayout()
    Me.ResultTabPage.SuspendLayout()
    CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.CommandTextTabPage.SuspendLayout()
    Me.StatusStrip.SuspendLayout()
    Me.MainToolStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'ImageList24
    '
    Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList24.Images.SetKeyName(0, "media_play_green.png")
    '
    'TabControl
    '
    Me.TabControl.Controls.Add(Me.ResultTabPage)
    Me.TabControl.Controls.Add(Me.CommandTextTabPage)
    Me.TabControl.Location = New System.Drawing.Point(130, 25)
    Me.TabControl.Name = "TabControl"
    Me.TabControl.SelectedIndex = 0
    Me.TabControl.Size = New System.Drawing.Size(464, 160)
    Me.TabControl.TabIndex = 8
    '
    'ResultTabPage
    '
    Me.ResultTabPage.Controls.Add(Me.Grid)
    Me.ResultTabPage.Location = New System.Drawing.Point(4, 22)
    Me.ResultTabPage.Name = "ResultTabPage"
    Me.ResultTabPage.Padding = New System.Windows.Forms.Padding(3)
    Me.ResultTabPage.Size = New System.Drawing.Size(456, 134)
    Me.ResultTabPage.TabIndex = 0
    Me.ResultTabPage.Text = "Result"
    Me.ResultTabPage.UseVisualStyleBackColor = True
    '
    'Grid
    '
    Me.Grid.AllowUpdate = False
    Me.Grid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Grid.ExtendRightColumn = True
    Me.Grid.GroupByCaption = "Drag a column header here to group by that column"
    Me.Grid.Images.Add(CType(resources.GetObject("Grid.Images"), System.Drawing.Image))
    Me.Grid.Location = New System.Drawing.Point(56, 24)
    Me.Grid.Name = "Grid"
    Me.Grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
    Me.Grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
    Me.Grid.PreviewInfo.ZoomFactor = 75
    Me.Grid.PrintInfo.PageSettings = CType(resources.GetObject("Grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
    Me.Grid.Size = New System.Drawing.Size(208, 67)
    Me.Grid.TabIndex = 1
    Me.Grid.Text = "C1TrueDBGrid1"
    Me.Grid.PropBag = resources.GetString("Grid.PropBag")
    '
    'CommandTextTabPage
    '
    Me.CommandTextTabPage.Controls.Add(Me.CommandTextRichTextBox)
    Me.CommandTextTabPage.Location = New System.Drawing.Point(4, 22)
    Me.CommandTextTabPage.Name = "CommandTextTabPage"
    Me.CommandTextTabPage.Padding = New System.Windows.Forms.Padding(3)
    Me.CommandTextTabPage.Size = New System.Drawing.Size(456, 134)
    Me.CommandTextTabPage.TabIndex = 1
    Me.CommandTextTabPage.Text = "Command"
    Me.CommandTextTabPage.UseVisualStyleBackColor = True
    '
    'CommandTextRichTextBox
    '
    Me.CommandTextRichTextBox.Location = New System.Drawing.Point(72, 16)
    Me.CommandTextRichTextBox.Name = "CommandTextRichTextBox"
    Me.CommandTextRichTextBox.Size = New System.Drawing.Size(100, 96)
    Me.CommandTextRichTextBox.TabIndex = 0
    Me.CommandTextRichTextBox.Text = ""
    Me.CommandTextRichTextBox.WordWrap = False
    '
    'StatusStrip
    '
    Me.StatusStrip.AutoSize = False
    Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RowCountToolStripLabel})
    Me.StatusStrip.Location = New System.Drawing.Point(0, 218)
    Me.StatusStrip.Name = "StatusStrip"
    Me.StatusStrip.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StatusStrip.Size = New System.Drawing.Size(641, 22)
    Me.StatusStrip.TabIndex = 9
    Me.StatusStrip.Text = "StatusStrip1"
    '
    'RowCountToolStripLabel
    '
    Me.RowCountToolStripLabel.AutoSize = False
    Me.RowCountToolStripLabel.Name = "RowCountToolStripLabel"
    Me.RowCountToolStripLabel.Size = New System.Drawing.Size(626, 17)
    Me.RowCountToolStripLabel.Spring = True
    Me.RowCountToolStripLabel.Text = "Rows"
    Me.RowCountToolStripLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'MainToolStrip
    '
    Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
    Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExecuteToolStripButton, Me.DescToolStripItem})
    Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
    Me.MainToolStrip.Name = "MainToolStrip"
    Me.MainToolStrip.Size = New System.Drawing.Size(641, 31)
    Me.MainToolStrip.TabIndex = 10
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
    'DescToolStripItem
    '
    Me.DescToolStripItem.Name = "DescToolStripItem"
    Me.DescToolStripItem.Object = Nothing
    Me.DescToolStripItem.Size = New System.Drawing.Size(164, 28)
    Me.DescToolStripItem.Text = "ToolStripRepositoryObjectDescription1"
    '
    'DataSourceRuleCommandUserControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.TabControl)
    Me.Controls.Add(Me.StatusStrip)
    Me.Controls.Add(Me.MainToolStrip)
    Me.Name = "DataSourceRuleCommandUserControl"
    Me.Size = New System.Drawing.Size(641, 240)
    Me.TabControl.ResumeLayout(False)
    Me.ResultTabPage.ResumeLayout(False)
    CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.CommandTextTabPage.ResumeLayout(False)
    Me.StatusStrip.ResumeLayout(False)
    Me.StatusStrip.PerformLayout()
    Me.MainToolStrip.ResumeLayout(False)
    Me.MainToolStrip.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
  Friend WithEvents TabControl As System.Windows.Forms.TabControl
  Friend WithEvents ResultTabPage As System.Windows.Forms.TabPage
  Friend WithEvents CommandTextTabPage As System.Windows.Forms.TabPage
  Friend WithEvents Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
  Friend WithEvents CommandTextRichTextBox As System.Windows.Forms.RichTextBox
  Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
  Friend WithEvents RowCountToolStripLabel As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
  Friend WithEvents ExecuteToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents DescToolStripItem As Replay.ToolStripRepositoryObjectDescription

End Class
