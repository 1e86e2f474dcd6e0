Partial Class RepositoryFolderControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ControlStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents FolderListView As System.Windows.Forms.ListView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositoryFolderControl))
        Me.FolderListView = New System.Windows.Forms.ListView
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ControlStatusBar = New System.Windows.Forms.StatusBar
        Me.ControlToolStrip = New System.Windows.Forms.ToolStrip
        Me.NewFolderToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PasteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExecuteToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton
        Me.ExecuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MapAndExecuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.QuickReportToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DisplayColumnsToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.DescToolStripThing = New Replay.ToolStripRepositoryObjectDescription
        Me.ControlToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderListView
        '
        Me.FolderListView.AllowDrop = True
        Me.FolderListView.FullRowSelect = True
        Me.FolderListView.HideSelection = False
        Me.FolderListView.LargeImageList = Me.ImageList24
        Me.FolderListView.Location = New System.Drawing.Point(40, 192)
        Me.FolderListView.Name = "FolderListView"
        Me.FolderListView.Size = New System.Drawing.Size(424, 56)
        Me.FolderListView.SmallImageList = Me.ImageList16
        Me.FolderListView.TabIndex = 0
        Me.FolderListView.UseCompatibleStateImageBehavior = False
        Me.FolderListView.View = System.Windows.Forms.View.Details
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
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "")
        Me.ImageList16.Images.SetKeyName(2, "")
        Me.ImageList16.Images.SetKeyName(3, "")
        Me.ImageList16.Images.SetKeyName(4, "")
        Me.ImageList16.Images.SetKeyName(5, "")
        Me.ImageList16.Images.SetKeyName(6, "")
        Me.ImageList16.Images.SetKeyName(7, "")
        Me.ImageList16.Images.SetKeyName(8, "")
        Me.ImageList16.Images.SetKeyName(9, "")
        Me.ImageList16.Images.SetKeyName(10, "")
        Me.ImageList16.Images.SetKeyName(11, "")
        Me.ImageList16.Images.SetKeyName(12, "colors16.png")
        Me.ImageList16.Images.SetKeyName(13, "branch_view.png")
        Me.ImageList16.Images.SetKeyName(14, "tableSnapshot.png")
        '
        'ControlStatusBar
        '
        Me.ControlStatusBar.Location = New System.Drawing.Point(0, 266)
        Me.ControlStatusBar.Name = "ControlStatusBar"
        Me.ControlStatusBar.Size = New System.Drawing.Size(496, 22)
        Me.ControlStatusBar.SizingGrip = False
        Me.ControlStatusBar.TabIndex = 1
        Me.ControlStatusBar.Text = "No Items"
        '
        'ControlToolStrip
        '
        Me.ControlToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ControlToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ControlToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewFolderToolStripButton, Me.ToolStripSeparator1, Me.CutToolStripButton, Me.CopyToolStripButton, Me.PasteToolStripButton, Me.ToolStripSeparator2, Me.ExecuteToolStripSplitButton, Me.RefreshToolStripButton, Me.ToolStripSeparator3, Me.QuickReportToolStripButton, Me.DisplayColumnsToolStripButton, Me.ToolStripSeparator4, Me.DescToolStripThing})
        Me.ControlToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ControlToolStrip.Name = "ControlToolStrip"
        Me.ControlToolStrip.Size = New System.Drawing.Size(496, 31)
        Me.ControlToolStrip.TabIndex = 4
        Me.ControlToolStrip.Text = "ToolStrip1"
        '
        'NewFolderToolStripButton
        '
        Me.NewFolderToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewFolderToolStripButton.Image = My.Resources.Resources.folder_new
        Me.NewFolderToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewFolderToolStripButton.Name = "NewFolderToolStripButton"
        Me.NewFolderToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.NewFolderToolStripButton.Text = "New Folder"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'CutToolStripButton
        '
        Me.CutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CutToolStripButton.Image = My.Resources.Resources.cut
        Me.CutToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CutToolStripButton.Name = "CutToolStripButton"
        Me.CutToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CutToolStripButton.Text = "ToolStripButton1"
        Me.CutToolStripButton.ToolTipText = "Cut"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyToolStripButton.Image = My.Resources.Resources.copy
        Me.CopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        Me.CopyToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CopyToolStripButton.Text = "ToolStripButton1"
        Me.CopyToolStripButton.ToolTipText = "Copy"
        '
        'PasteToolStripButton
        '
        Me.PasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PasteToolStripButton.Image = My.Resources.Resources.paste
        Me.PasteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteToolStripButton.Name = "PasteToolStripButton"
        Me.PasteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.PasteToolStripButton.Text = "ToolStripButton1"
        Me.PasteToolStripButton.ToolTipText = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'ExecuteToolStripSplitButton
        '
        Me.ExecuteToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExecuteToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExecuteToolStripMenuItem, Me.MapAndExecuteToolStripMenuItem})
        Me.ExecuteToolStripSplitButton.Image = My.Resources.Resources.media_play_green
        Me.ExecuteToolStripSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExecuteToolStripSplitButton.Name = "ExecuteToolStripSplitButton"
        Me.ExecuteToolStripSplitButton.Size = New System.Drawing.Size(40, 28)
        Me.ExecuteToolStripSplitButton.Text = "ToolStripSplitButton1"
        Me.ExecuteToolStripSplitButton.ToolTipText = "Execute"
        '
        'ExecuteToolStripMenuItem
        '
        Me.ExecuteToolStripMenuItem.Name = "ExecuteToolStripMenuItem"
        Me.ExecuteToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ExecuteToolStripMenuItem.Text = "Execute"
        '
        'MapAndExecuteToolStripMenuItem
        '
        Me.MapAndExecuteToolStripMenuItem.Name = "MapAndExecuteToolStripMenuItem"
        Me.MapAndExecuteToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.MapAndExecuteToolStripMenuItem.Text = "Map and Execute"
        '
        'RefreshToolStripButton
        '
        Me.RefreshToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshToolStripButton.Image = My.Resources.Resources.refresh
        Me.RefreshToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshToolStripButton.Name = "RefreshToolStripButton"
        Me.RefreshToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.RefreshToolStripButton.Text = "ToolStripButton1"
        Me.RefreshToolStripButton.ToolTipText = "Refresh"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'QuickReportToolStripButton
        '
        Me.QuickReportToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.QuickReportToolStripButton.Image = My.Resources.Resources.briefcase_document
        Me.QuickReportToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickReportToolStripButton.Name = "QuickReportToolStripButton"
        Me.QuickReportToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.QuickReportToolStripButton.Text = "ToolStripButton1"
        Me.QuickReportToolStripButton.ToolTipText = "Quick Report"
        '
        'DisplayColumnsToolStripButton
        '
        Me.DisplayColumnsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DisplayColumnsToolStripButton.Image = My.Resources.Resources.layout_vertical
        Me.DisplayColumnsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DisplayColumnsToolStripButton.Name = "DisplayColumnsToolStripButton"
        Me.DisplayColumnsToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.DisplayColumnsToolStripButton.Text = "ToolStripButton1"
        Me.DisplayColumnsToolStripButton.ToolTipText = "Display Columns"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 31)
        '
        'DescToolStripThing
        '
        Me.DescToolStripThing.Name = "DescToolStripThing"
        Me.DescToolStripThing.Object = Nothing
        Me.DescToolStripThing.Size = New System.Drawing.Size(164, 28)
        Me.DescToolStripThing.Text = "ToolStripRepositoryObjectDescription1"
        '
        'RepositoryFolderControl
        '
        Me.Controls.Add(Me.FolderListView)
        Me.Controls.Add(Me.ControlStatusBar)
        Me.Controls.Add(Me.ControlToolStrip)
        Me.Name = "RepositoryFolderControl"
        Me.Size = New System.Drawing.Size(496, 288)
        Me.ControlToolStrip.ResumeLayout(False)
        Me.ControlToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ControlToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewFolderToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExecuteToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ExecuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MapAndExecuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents QuickReportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DescToolStripThing As Replay.ToolStripRepositoryObjectDescription
    Friend WithEvents DisplayColumnsToolStripButton As System.Windows.Forms.ToolStripButton

End Class
