<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MainFileMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileOpenMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileNewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileExitMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents DataSourcesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DataSourceNewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileCloseMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EncryptionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EncAddNewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EncSetDefaultMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents DataSourceShowAllMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents StatusTimer As System.Windows.Forms.Timer
    Friend WithEvents EncShowUseMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AnyFileOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents EncShowPasswordsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents WindowMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DataSourcePasswordMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents UserFavoritesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpAboutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DebugRepositoryInfoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ObjectCacheMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsByteViewerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsDataSetCompareMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsOptionsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DebugMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents DebugTraceSettingsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents MainFolderMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FolderNewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsSearchMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CreateSqlServerDatabaseMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsChartMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileRecentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FindToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents AllDataSourcesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FavoritesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ConnectionOptionsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsRecentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents CreateFbEmbeddedDatabaseMenuItem As System.Windows.Forms.MenuItem

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MainFileMenuItem = New System.Windows.Forms.MenuItem
        Me.FileNewMenuItem = New System.Windows.Forms.MenuItem
        Me.FileOpenMenuItem = New System.Windows.Forms.MenuItem
        Me.FileRecentMenuItem = New System.Windows.Forms.MenuItem
        Me.FileCloseMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.FileExitMenuItem = New System.Windows.Forms.MenuItem
        Me.MainFolderMenuItem = New System.Windows.Forms.MenuItem
        Me.FolderNewMenuItem = New System.Windows.Forms.MenuItem
        Me.UserFavoritesMenuItem = New System.Windows.Forms.MenuItem
        Me.DataSourcesMenuItem = New System.Windows.Forms.MenuItem
        Me.DataSourceNewMenuItem = New System.Windows.Forms.MenuItem
        Me.DataSourceShowAllMenuItem = New System.Windows.Forms.MenuItem
        Me.DataSourcePasswordMenuItem = New System.Windows.Forms.MenuItem
        Me.EncryptionMenuItem = New System.Windows.Forms.MenuItem
        Me.EncAddNewMenuItem = New System.Windows.Forms.MenuItem
        Me.EncShowPasswordsMenuItem = New System.Windows.Forms.MenuItem
        Me.EncShowUseMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.EncSetDefaultMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsSearchMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsDataSetCompareMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsChartMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.ToolsByteViewerMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.ToolsOptionsMenuItem = New System.Windows.Forms.MenuItem
        Me.CreateSqlServerDatabaseMenuItem = New System.Windows.Forms.MenuItem
        Me.CreateFbEmbeddedDatabaseMenuItem = New System.Windows.Forms.MenuItem
        Me.ConnectionOptionsMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsRecentMenuItem = New System.Windows.Forms.MenuItem
        Me.WindowMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpAboutMenuItem = New System.Windows.Forms.MenuItem
        Me.DebugMenuItem = New System.Windows.Forms.MenuItem
        Me.DebugRepositoryInfoMenuItem = New System.Windows.Forms.MenuItem
        Me.ObjectCacheMenuItem = New System.Windows.Forms.MenuItem
        Me.DebugTraceSettingsMenuItem = New System.Windows.Forms.MenuItem
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.StatusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AnyFileOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.FindToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.AllDataSourcesToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.FavoritesToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.ToolStrip1.SuspendLayout()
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
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.CheckFileExists = False
        Me.OpenFileDialog.Filter = "Data Work Book|*.dwb"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "Data Work Book|*.dwb"
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MainFileMenuItem, Me.MainFolderMenuItem, Me.DataSourcesMenuItem, Me.EncryptionMenuItem, Me.ToolsMenuItem, Me.WindowMenuItem, Me.HelpMenuItem, Me.DebugMenuItem})
        '
        'MainFileMenuItem
        '
        Me.MainFileMenuItem.Index = 0
        Me.MainFileMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileNewMenuItem, Me.FileOpenMenuItem, Me.FileRecentMenuItem, Me.FileCloseMenuItem, Me.MenuItem3, Me.FileExitMenuItem})
        Me.MainFileMenuItem.Text = "&File"
        '
        'FileNewMenuItem
        '
        Me.FileNewMenuItem.Index = 0
        Me.FileNewMenuItem.Text = "&New"
        '
        'FileOpenMenuItem
        '
        Me.FileOpenMenuItem.Index = 1
        Me.FileOpenMenuItem.Text = "&Open"
        '
        'FileRecentMenuItem
        '
        Me.FileRecentMenuItem.Index = 2
        Me.FileRecentMenuItem.Text = "&Recent"
        '
        'FileCloseMenuItem
        '
        Me.FileCloseMenuItem.Index = 3
        Me.FileCloseMenuItem.Text = "&Close"
        Me.FileCloseMenuItem.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'FileExitMenuItem
        '
        Me.FileExitMenuItem.Index = 5
        Me.FileExitMenuItem.Text = "E&xit"
        '
        'MainFolderMenuItem
        '
        Me.MainFolderMenuItem.Index = 1
        Me.MainFolderMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FolderNewMenuItem, Me.UserFavoritesMenuItem})
        Me.MainFolderMenuItem.Text = "Fo&lder"
        '
        'FolderNewMenuItem
        '
        Me.FolderNewMenuItem.Index = 0
        Me.FolderNewMenuItem.Text = "&New..."
        '
        'UserFavoritesMenuItem
        '
        Me.UserFavoritesMenuItem.Index = 1
        Me.UserFavoritesMenuItem.Text = "&Favorites"
        '
        'DataSourcesMenuItem
        '
        Me.DataSourcesMenuItem.Index = 2
        Me.DataSourcesMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DataSourceNewMenuItem, Me.DataSourceShowAllMenuItem, Me.DataSourcePasswordMenuItem})
        Me.DataSourcesMenuItem.Text = "Data Sources"
        '
        'DataSourceNewMenuItem
        '
        Me.DataSourceNewMenuItem.Index = 0
        Me.DataSourceNewMenuItem.Text = "&New Data Source..."
        '
        'DataSourceShowAllMenuItem
        '
        Me.DataSourceShowAllMenuItem.Index = 1
        Me.DataSourceShowAllMenuItem.Text = "&Show All..."
        '
        'DataSourcePasswordMenuItem
        '
        Me.DataSourcePasswordMenuItem.Index = 2
        Me.DataSourcePasswordMenuItem.Text = "&Passwords..."
        '
        'EncryptionMenuItem
        '
        Me.EncryptionMenuItem.Index = 3
        Me.EncryptionMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EncAddNewMenuItem, Me.EncShowPasswordsMenuItem, Me.EncShowUseMenuItem, Me.MenuItem4, Me.EncSetDefaultMenuItem})
        Me.EncryptionMenuItem.Text = "Encryption"
        '
        'EncAddNewMenuItem
        '
        Me.EncAddNewMenuItem.Index = 0
        Me.EncAddNewMenuItem.Text = "&New Passphrase"
        '
        'EncShowPasswordsMenuItem
        '
        Me.EncShowPasswordsMenuItem.Index = 1
        Me.EncShowPasswordsMenuItem.Text = "Show &Passphrases"
        '
        'EncShowUseMenuItem
        '
        Me.EncShowUseMenuItem.Index = 2
        Me.EncShowUseMenuItem.Text = "&Show Usage..."
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'EncSetDefaultMenuItem
        '
        Me.EncSetDefaultMenuItem.Index = 4
        Me.EncSetDefaultMenuItem.Text = "&Set Default"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.Index = 4
        Me.ToolsMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ToolsSearchMenuItem, Me.ToolsRecentMenuItem, Me.MenuItem2, Me.ToolsDataSetCompareMenuItem, Me.ToolsChartMenuItem, Me.MenuItem5, Me.ToolsByteViewerMenuItem, Me.MenuItem1, Me.ToolsOptionsMenuItem, Me.CreateSqlServerDatabaseMenuItem, Me.CreateFbEmbeddedDatabaseMenuItem, Me.ConnectionOptionsMenuItem})
        Me.ToolsMenuItem.Text = "&Tools"
        '
        'ToolsSearchMenuItem
        '
        Me.ToolsSearchMenuItem.Index = 0
        Me.ToolsSearchMenuItem.Text = "&Search"
        '
        'ToolsDataSetCompareMenuItem
        '
        Me.ToolsDataSetCompareMenuItem.Index = 3
        Me.ToolsDataSetCompareMenuItem.Text = "C&ompare data"
        '
        'ToolsChartMenuItem
        '
        Me.ToolsChartMenuItem.Index = 4
        Me.ToolsChartMenuItem.Text = "&Chart"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "-"
        '
        'ToolsByteViewerMenuItem
        '
        Me.ToolsByteViewerMenuItem.Index = 6
        Me.ToolsByteViewerMenuItem.Text = "&File Viewer"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 7
        Me.MenuItem1.Text = "-"
        '
        'ToolsOptionsMenuItem
        '
        Me.ToolsOptionsMenuItem.Index = 8
        Me.ToolsOptionsMenuItem.Text = "&Highlighting"
        '
        'CreateSqlServerDatabaseMenuItem
        '
        Me.CreateSqlServerDatabaseMenuItem.Index = 9
        Me.CreateSqlServerDatabaseMenuItem.Text = "Create SQL Server Database"
        Me.CreateSqlServerDatabaseMenuItem.Visible = False
        '
        'CreateFbEmbeddedDatabaseMenuItem
        '
        Me.CreateFbEmbeddedDatabaseMenuItem.Index = 10
        Me.CreateFbEmbeddedDatabaseMenuItem.Text = "Create Firebird Embedded Database"
        '
        'ConnectionOptionsMenuItem
        '
        Me.ConnectionOptionsMenuItem.Index = 11
        Me.ConnectionOptionsMenuItem.Text = "Connection &Options"
        '
        'ToolsRecentMenuItem
        '
        Me.ToolsRecentMenuItem.Index = 1
        Me.ToolsRecentMenuItem.Text = "&Recent Analysis"
        '
        'WindowMenuItem
        '
        Me.WindowMenuItem.Index = 5
        Me.WindowMenuItem.MdiList = True
        Me.WindowMenuItem.Text = "&Window"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Index = 6
        Me.HelpMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpAboutMenuItem})
        Me.HelpMenuItem.Text = "&Help"
        '
        'HelpAboutMenuItem
        '
        Me.HelpAboutMenuItem.Index = 0
        Me.HelpAboutMenuItem.Text = "&About"
        '
        'DebugMenuItem
        '
        Me.DebugMenuItem.Index = 7
        Me.DebugMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DebugRepositoryInfoMenuItem, Me.ObjectCacheMenuItem, Me.DebugTraceSettingsMenuItem})
        Me.DebugMenuItem.Text = "&Debug"
        '
        'DebugRepositoryInfoMenuItem
        '
        Me.DebugRepositoryInfoMenuItem.Index = 0
        Me.DebugRepositoryInfoMenuItem.Text = "Repository &Info"
        '
        'ObjectCacheMenuItem
        '
        Me.ObjectCacheMenuItem.Index = 1
        Me.ObjectCacheMenuItem.Text = "Object Cache Info"
        '
        'DebugTraceSettingsMenuItem
        '
        Me.DebugTraceSettingsMenuItem.Index = 2
        Me.DebugTraceSettingsMenuItem.Text = "&Trace Settings"
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 439)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(704, 22)
        Me.StatusBar.TabIndex = 10
        '
        'StatusTimer
        '
        Me.StatusTimer.Interval = 1000
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripButton, Me.FindToolStripButton1, Me.AllDataSourcesToolStripButton, Me.FavoritesToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(704, 31)
        Me.ToolStrip1.TabIndex = 12
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = My.Resources.Resources.folder
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.OpenToolStripButton.Text = "Open Repository"
        '
        'FindToolStripButton1
        '
        Me.FindToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FindToolStripButton1.Image = My.Resources.Resources.find
        Me.FindToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FindToolStripButton1.Name = "FindToolStripButton1"
        Me.FindToolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.FindToolStripButton1.Text = "ToolStripButton1"
        Me.FindToolStripButton1.ToolTipText = "Search"
        '
        'AllDataSourcesToolStripButton
        '
        Me.AllDataSourcesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AllDataSourcesToolStripButton.Image = My.Resources.Resources.data_copy
        Me.AllDataSourcesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AllDataSourcesToolStripButton.Name = "AllDataSourcesToolStripButton"
        Me.AllDataSourcesToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.AllDataSourcesToolStripButton.Text = "ToolStripButton1"
        Me.AllDataSourcesToolStripButton.ToolTipText = "Show all data sources"
        '
        'FavoritesToolStripButton
        '
        Me.FavoritesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FavoritesToolStripButton.Image = My.Resources.Resources.star_yellow
        Me.FavoritesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FavoritesToolStripButton.Name = "FavoritesToolStripButton"
        Me.FavoritesToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.FavoritesToolStripButton.Text = "ToolStripButton1"
        Me.FavoritesToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.FavoritesToolStripButton.ToolTipText = "Favorites"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(704, 461)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu
        Me.Name = "MainForm"
        Me.Text = "Not Connected"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
