Partial Class DataSourceConfigurationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UserTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CatalogPanelCatalogLable As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents BrowseOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents AdvancedTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ConnectionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ConnectionPropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents IntegratedSecurityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TestConnectionButton As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents BrowseDataSourceButton As System.Windows.Forms.Button
    Friend WithEvents DescPanel As System.Windows.Forms.Panel
    Friend WithEvents DatabasePanel As System.Windows.Forms.Panel
    Friend WithEvents UsernamePanel As System.Windows.Forms.Panel
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents NetworkPanel As System.Windows.Forms.Panel
    Friend WithEvents GenericPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GenericConnectionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ExcelPanel As System.Windows.Forms.Panel
    Friend WithEvents ExcelVersionNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GenericProviderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExcelHearderRowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExcelVersionContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CatalogPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CatalogTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PasswordTokenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShowDriversButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents FilenameLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceConfigurationForm))
        Me.UserTextBox = New System.Windows.Forms.TextBox
        Me.DatabaseTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CatalogPanelCatalogLable = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ServerTextBox = New System.Windows.Forms.TextBox
        Me.PortTextBox = New System.Windows.Forms.TextBox
        Me.FilenameLabel = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.FilenameTextBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.BrowseOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Label13 = New System.Windows.Forms.Label
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.MainTabControl = New System.Windows.Forms.TabControl
        Me.ConnectionTabPage = New System.Windows.Forms.TabPage
        Me.ExcelPanel = New System.Windows.Forms.Panel
        Me.ExcelHearderRowCheckBox = New System.Windows.Forms.CheckBox
        Me.ExcelVersionNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.ExcelVersionContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.GenericPanel = New System.Windows.Forms.Panel
        Me.ShowDriversButton = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.GenericProviderComboBox = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.PasswordTokenTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GenericConnectionTextBox = New System.Windows.Forms.TextBox
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.DatabasePanel = New System.Windows.Forms.Panel
        Me.BrowseDataSourceButton = New System.Windows.Forms.Button
        Me.NetworkPanel = New System.Windows.Forms.Panel
        Me.CatalogPanel = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.CatalogTextBox = New System.Windows.Forms.TextBox
        Me.UsernamePanel = New System.Windows.Forms.Panel
        Me.IntegratedSecurityCheckBox = New System.Windows.Forms.CheckBox
        Me.DescPanel = New System.Windows.Forms.Panel
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.AdvancedTabPage = New System.Windows.Forms.TabPage
        Me.ConnectionPropertyGrid = New System.Windows.Forms.PropertyGrid
        Me.TestConnectionButton = New System.Windows.Forms.Button
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainTabControl.SuspendLayout()
        Me.ConnectionTabPage.SuspendLayout()
        Me.ExcelPanel.SuspendLayout()
        CType(Me.ExcelVersionNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GenericPanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.DatabasePanel.SuspendLayout()
        Me.NetworkPanel.SuspendLayout()
        Me.CatalogPanel.SuspendLayout()
        Me.UsernamePanel.SuspendLayout()
        Me.DescPanel.SuspendLayout()
        Me.AdvancedTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserTextBox
        '
        Me.UserTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserTextBox.Enabled = False
        Me.UserTextBox.Location = New System.Drawing.Point(120, 8)
        Me.UserTextBox.Name = "UserTextBox"
        Me.UserTextBox.Size = New System.Drawing.Size(64, 20)
        Me.UserTextBox.TabIndex = 5
        '
        'DatabaseTextBox
        '
        Me.DatabaseTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseTextBox.Enabled = False
        Me.DatabaseTextBox.Location = New System.Drawing.Point(120, 8)
        Me.DatabaseTextBox.Name = "DatabaseTextBox"
        Me.DatabaseTextBox.Size = New System.Drawing.Size(152, 20)
        Me.DatabaseTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Username"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CatalogPanelCatalogLable
        '
        Me.CatalogPanelCatalogLable.Location = New System.Drawing.Point(48, 8)
        Me.CatalogPanelCatalogLable.Name = "CatalogPanelCatalogLable"
        Me.CatalogPanelCatalogLable.Size = New System.Drawing.Size(72, 23)
        Me.CatalogPanelCatalogLable.TabIndex = 5
        Me.CatalogPanelCatalogLable.Text = "Database"
        Me.CatalogPanelCatalogLable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ImageIndex = 0
        Me.Label4.ImageList = Me.LargeImageList
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 6
        '
        'LargeImageList
        '
        Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeImageList.Images.SetKeyName(0, "")
        Me.LargeImageList.Images.SetKeyName(1, "")
        Me.LargeImageList.Images.SetKeyName(2, "")
        Me.LargeImageList.Images.SetKeyName(3, "")
        Me.LargeImageList.Images.SetKeyName(4, "")
        Me.LargeImageList.Images.SetKeyName(5, "")
        Me.LargeImageList.Images.SetKeyName(6, "")
        Me.LargeImageList.Images.SetKeyName(7, "")
        Me.LargeImageList.Images.SetKeyName(8, "")
        Me.LargeImageList.Images.SetKeyName(9, "")
        Me.LargeImageList.Images.SetKeyName(10, "folders.ico")
        '
        'Label6
        '
        Me.Label6.ImageIndex = 2
        Me.Label6.ImageList = Me.LargeImageList
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 24)
        Me.Label6.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.ImageIndex = 3
        Me.Label7.ImageList = Me.LargeImageList
        Me.Label7.Location = New System.Drawing.Point(8, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 24)
        Me.Label7.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.ImageIndex = 4
        Me.Label8.ImageList = Me.LargeImageList
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 24)
        Me.Label8.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(48, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 23)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Server"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(48, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 23)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Port"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ServerTextBox
        '
        Me.ServerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServerTextBox.Enabled = False
        Me.ServerTextBox.Location = New System.Drawing.Point(120, 8)
        Me.ServerTextBox.Name = "ServerTextBox"
        Me.ServerTextBox.Size = New System.Drawing.Size(104, 20)
        Me.ServerTextBox.TabIndex = 0
        '
        'PortTextBox
        '
        Me.PortTextBox.Enabled = False
        Me.PortTextBox.Location = New System.Drawing.Point(120, 40)
        Me.PortTextBox.Name = "PortTextBox"
        Me.PortTextBox.Size = New System.Drawing.Size(72, 20)
        Me.PortTextBox.TabIndex = 1
        '
        'FilenameLabel
        '
        Me.FilenameLabel.Location = New System.Drawing.Point(48, 8)
        Me.FilenameLabel.Name = "FilenameLabel"
        Me.FilenameLabel.Size = New System.Drawing.Size(72, 23)
        Me.FilenameLabel.TabIndex = 16
        Me.FilenameLabel.Text = "File"
        Me.FilenameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.ImageIndex = 6
        Me.Label12.ImageList = Me.LargeImageList
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 24)
        Me.Label12.TabIndex = 15
        '
        'FilenameTextBox
        '
        Me.FilenameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilenameTextBox.Enabled = False
        Me.FilenameTextBox.Location = New System.Drawing.Point(120, 8)
        Me.FilenameTextBox.Name = "FilenameTextBox"
        Me.FilenameTextBox.Size = New System.Drawing.Size(72, 20)
        Me.FilenameTextBox.TabIndex = 0
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(200, 8)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButton.TabIndex = 1
        Me.BrowseButton.Text = "Browse ..."
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.Location = New System.Drawing.Point(125, 335)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(208, 23)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Edit the connection details and press OK"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormOKButton.Location = New System.Drawing.Point(413, 335)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 3
        Me.FormOKButton.Text = "OK"
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(493, 335)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 4
        Me.FormCancelButton.Text = "Cancel"
        '
        'MainTabControl
        '
        Me.MainTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainTabControl.Controls.Add(Me.ConnectionTabPage)
        Me.MainTabControl.Controls.Add(Me.AdvancedTabPage)
        Me.MainTabControl.Location = New System.Drawing.Point(0, 8)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(581, 319)
        Me.MainTabControl.TabIndex = 1
        '
        'ConnectionTabPage
        '
        Me.ConnectionTabPage.AutoScroll = True
        Me.ConnectionTabPage.Controls.Add(Me.ExcelPanel)
        Me.ConnectionTabPage.Controls.Add(Me.GenericPanel)
        Me.ConnectionTabPage.Controls.Add(Me.FilePanel)
        Me.ConnectionTabPage.Controls.Add(Me.DatabasePanel)
        Me.ConnectionTabPage.Controls.Add(Me.NetworkPanel)
        Me.ConnectionTabPage.Controls.Add(Me.CatalogPanel)
        Me.ConnectionTabPage.Controls.Add(Me.UsernamePanel)
        Me.ConnectionTabPage.Controls.Add(Me.DescPanel)
        Me.ConnectionTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ConnectionTabPage.Name = "ConnectionTabPage"
        Me.ConnectionTabPage.Size = New System.Drawing.Size(573, 293)
        Me.ConnectionTabPage.TabIndex = 1
        Me.ConnectionTabPage.Text = "Connection"
        '
        'ExcelPanel
        '
        Me.ExcelPanel.Controls.Add(Me.ExcelHearderRowCheckBox)
        Me.ExcelPanel.Controls.Add(Me.ExcelVersionNumericUpDown)
        Me.ExcelPanel.Controls.Add(Me.Label16)
        Me.ExcelPanel.Controls.Add(Me.Label17)
        Me.ExcelPanel.Location = New System.Drawing.Point(272, 232)
        Me.ExcelPanel.Name = "ExcelPanel"
        Me.ExcelPanel.Size = New System.Drawing.Size(272, 40)
        Me.ExcelPanel.TabIndex = 7
        '
        'ExcelHearderRowCheckBox
        '
        Me.ExcelHearderRowCheckBox.Location = New System.Drawing.Point(168, 8)
        Me.ExcelHearderRowCheckBox.Name = "ExcelHearderRowCheckBox"
        Me.ExcelHearderRowCheckBox.Size = New System.Drawing.Size(96, 24)
        Me.ExcelHearderRowCheckBox.TabIndex = 1
        Me.ExcelHearderRowCheckBox.Text = "Header Row"
        '
        'ExcelVersionNumericUpDown
        '
        Me.ExcelVersionNumericUpDown.ContextMenuStrip = Me.ExcelVersionContextMenuStrip
        Me.ExcelVersionNumericUpDown.Location = New System.Drawing.Point(120, 8)
        Me.ExcelVersionNumericUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.ExcelVersionNumericUpDown.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.ExcelVersionNumericUpDown.Name = "ExcelVersionNumericUpDown"
        Me.ExcelVersionNumericUpDown.Size = New System.Drawing.Size(40, 20)
        Me.ExcelVersionNumericUpDown.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.ExcelVersionNumericUpDown, "Right click to show versions")
        Me.ExcelVersionNumericUpDown.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'ExcelVersionContextMenuStrip
        '
        Me.ExcelVersionContextMenuStrip.Name = "ExcelVersionContextMenuStrip"
        Me.ExcelVersionContextMenuStrip.ShowImageMargin = False
        Me.ExcelVersionContextMenuStrip.Size = New System.Drawing.Size(36, 4)
        '
        'Label16
        '
        Me.Label16.ImageIndex = 9
        Me.Label16.ImageList = Me.LargeImageList
        Me.Label16.Location = New System.Drawing.Point(8, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 24)
        Me.Label16.TabIndex = 15
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(48, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 23)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "Excel Version"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GenericPanel
        '
        Me.GenericPanel.Controls.Add(Me.ShowDriversButton)
        Me.GenericPanel.Controls.Add(Me.Label18)
        Me.GenericPanel.Controls.Add(Me.GenericProviderComboBox)
        Me.GenericPanel.Controls.Add(Me.Label19)
        Me.GenericPanel.Controls.Add(Me.PasswordTokenTextBox)
        Me.GenericPanel.Controls.Add(Me.Label2)
        Me.GenericPanel.Controls.Add(Me.GenericConnectionTextBox)
        Me.GenericPanel.Location = New System.Drawing.Point(248, 72)
        Me.GenericPanel.Name = "GenericPanel"
        Me.GenericPanel.Size = New System.Drawing.Size(264, 72)
        Me.GenericPanel.TabIndex = 6
        '
        'ShowDriversButton
        '
        Me.ShowDriversButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ShowDriversButton.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ShowDriversButton.ImageIndex = 8
        Me.ShowDriversButton.ImageList = Me.LargeImageList
        Me.ShowDriversButton.Location = New System.Drawing.Point(11, 8)
        Me.ShowDriversButton.Name = "ShowDriversButton"
        Me.ShowDriversButton.Size = New System.Drawing.Size(28, 28)
        Me.ShowDriversButton.TabIndex = 22
        Me.ToolTip.SetToolTip(Me.ShowDriversButton, "Show registered drivers")
        Me.ShowDriversButton.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(48, 37)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 32)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "Password Token"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GenericProviderComboBox
        '
        Me.GenericProviderComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GenericProviderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GenericProviderComboBox.Location = New System.Drawing.Point(176, 8)
        Me.GenericProviderComboBox.Name = "GenericProviderComboBox"
        Me.GenericProviderComboBox.Size = New System.Drawing.Size(80, 21)
        Me.GenericProviderComboBox.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.ImageIndex = 1
        Me.Label19.ImageList = Me.LargeImageList
        Me.Label19.Location = New System.Drawing.Point(8, 40)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(24, 24)
        Me.Label19.TabIndex = 22
        '
        'PasswordTokenTextBox
        '
        Me.PasswordTokenTextBox.Location = New System.Drawing.Point(120, 40)
        Me.PasswordTokenTextBox.Name = "PasswordTokenTextBox"
        Me.PasswordTokenTextBox.Size = New System.Drawing.Size(104, 20)
        Me.PasswordTokenTextBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(48, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 32)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Provider String"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GenericConnectionTextBox
        '
        Me.GenericConnectionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GenericConnectionTextBox.Location = New System.Drawing.Point(120, 8)
        Me.GenericConnectionTextBox.Name = "GenericConnectionTextBox"
        Me.GenericConnectionTextBox.Size = New System.Drawing.Size(48, 20)
        Me.GenericConnectionTextBox.TabIndex = 0
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.Label12)
        Me.FilePanel.Controls.Add(Me.FilenameTextBox)
        Me.FilePanel.Controls.Add(Me.BrowseButton)
        Me.FilePanel.Controls.Add(Me.FilenameLabel)
        Me.FilePanel.Location = New System.Drawing.Point(232, 16)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(280, 40)
        Me.FilePanel.TabIndex = 5
        '
        'DatabasePanel
        '
        Me.DatabasePanel.Controls.Add(Me.BrowseDataSourceButton)
        Me.DatabasePanel.Controls.Add(Me.DatabaseTextBox)
        Me.DatabasePanel.Controls.Add(Me.Label6)
        Me.DatabasePanel.Controls.Add(Me.CatalogPanelCatalogLable)
        Me.DatabasePanel.Location = New System.Drawing.Point(8, 160)
        Me.DatabasePanel.Name = "DatabasePanel"
        Me.DatabasePanel.Size = New System.Drawing.Size(280, 40)
        Me.DatabasePanel.TabIndex = 3
        '
        'BrowseDataSourceButton
        '
        Me.BrowseDataSourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseDataSourceButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BrowseDataSourceButton.Enabled = False
        Me.BrowseDataSourceButton.Location = New System.Drawing.Point(192, 8)
        Me.BrowseDataSourceButton.Name = "BrowseDataSourceButton"
        Me.BrowseDataSourceButton.Size = New System.Drawing.Size(80, 23)
        Me.BrowseDataSourceButton.TabIndex = 1
        Me.BrowseDataSourceButton.Text = "Browse ..."
        Me.BrowseDataSourceButton.Visible = False
        '
        'NetworkPanel
        '
        Me.NetworkPanel.Controls.Add(Me.Label8)
        Me.NetworkPanel.Controls.Add(Me.Label9)
        Me.NetworkPanel.Controls.Add(Me.Label10)
        Me.NetworkPanel.Controls.Add(Me.ServerTextBox)
        Me.NetworkPanel.Controls.Add(Me.PortTextBox)
        Me.NetworkPanel.Controls.Add(Me.Label7)
        Me.NetworkPanel.Location = New System.Drawing.Point(8, 208)
        Me.NetworkPanel.Name = "NetworkPanel"
        Me.NetworkPanel.Size = New System.Drawing.Size(232, 72)
        Me.NetworkPanel.TabIndex = 4
        '
        'CatalogPanel
        '
        Me.CatalogPanel.Controls.Add(Me.Label3)
        Me.CatalogPanel.Controls.Add(Me.Label11)
        Me.CatalogPanel.Controls.Add(Me.CatalogTextBox)
        Me.CatalogPanel.Location = New System.Drawing.Point(8, 112)
        Me.CatalogPanel.Name = "CatalogPanel"
        Me.CatalogPanel.Size = New System.Drawing.Size(232, 40)
        Me.CatalogPanel.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 23)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Catalog"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.ImageIndex = 10
        Me.Label11.ImageList = Me.LargeImageList
        Me.Label11.Location = New System.Drawing.Point(8, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 24)
        Me.Label11.TabIndex = 22
        '
        'CatalogTextBox
        '
        Me.CatalogTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CatalogTextBox.Location = New System.Drawing.Point(120, 8)
        Me.CatalogTextBox.Name = "CatalogTextBox"
        Me.CatalogTextBox.Size = New System.Drawing.Size(104, 20)
        Me.CatalogTextBox.TabIndex = 1
        '
        'UsernamePanel
        '
        Me.UsernamePanel.Controls.Add(Me.Label4)
        Me.UsernamePanel.Controls.Add(Me.IntegratedSecurityCheckBox)
        Me.UsernamePanel.Controls.Add(Me.UserTextBox)
        Me.UsernamePanel.Controls.Add(Me.Label1)
        Me.UsernamePanel.Location = New System.Drawing.Point(8, 64)
        Me.UsernamePanel.Name = "UsernamePanel"
        Me.UsernamePanel.Size = New System.Drawing.Size(320, 40)
        Me.UsernamePanel.TabIndex = 1
        '
        'IntegratedSecurityCheckBox
        '
        Me.IntegratedSecurityCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntegratedSecurityCheckBox.Enabled = False
        Me.IntegratedSecurityCheckBox.Location = New System.Drawing.Point(192, 8)
        Me.IntegratedSecurityCheckBox.Name = "IntegratedSecurityCheckBox"
        Me.IntegratedSecurityCheckBox.Size = New System.Drawing.Size(120, 24)
        Me.IntegratedSecurityCheckBox.TabIndex = 6
        Me.IntegratedSecurityCheckBox.Text = "Integrated Security"
        '
        'DescPanel
        '
        Me.DescPanel.Controls.Add(Me.Label14)
        Me.DescPanel.Controls.Add(Me.Label15)
        Me.DescPanel.Controls.Add(Me.DescriptionTextBox)
        Me.DescPanel.Location = New System.Drawing.Point(8, 8)
        Me.DescPanel.Name = "DescPanel"
        Me.DescPanel.Size = New System.Drawing.Size(232, 40)
        Me.DescPanel.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(48, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 23)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Description"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.ImageIndex = 7
        Me.Label15.ImageList = Me.LargeImageList
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(24, 24)
        Me.Label15.TabIndex = 22
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(120, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(104, 20)
        Me.DescriptionTextBox.TabIndex = 1
        '
        'AdvancedTabPage
        '
        Me.AdvancedTabPage.Controls.Add(Me.ConnectionPropertyGrid)
        Me.AdvancedTabPage.Location = New System.Drawing.Point(4, 22)
        Me.AdvancedTabPage.Name = "AdvancedTabPage"
        Me.AdvancedTabPage.Size = New System.Drawing.Size(573, 293)
        Me.AdvancedTabPage.TabIndex = 0
        Me.AdvancedTabPage.Text = "Advanced"
        '
        'ConnectionPropertyGrid
        '
        Me.ConnectionPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConnectionPropertyGrid.HelpVisible = False
        Me.ConnectionPropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.ConnectionPropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.ConnectionPropertyGrid.Name = "ConnectionPropertyGrid"
        Me.ConnectionPropertyGrid.Size = New System.Drawing.Size(573, 293)
        Me.ConnectionPropertyGrid.TabIndex = 0
        Me.ConnectionPropertyGrid.ToolbarVisible = False
        '
        'TestConnectionButton
        '
        Me.TestConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TestConnectionButton.Location = New System.Drawing.Point(333, 335)
        Me.TestConnectionButton.Name = "TestConnectionButton"
        Me.TestConnectionButton.Size = New System.Drawing.Size(75, 23)
        Me.TestConnectionButton.TabIndex = 2
        Me.TestConnectionButton.Text = "Test"
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Select the directory where shema.ini or data can be found"
        Me.FolderBrowserDialog.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'DataSourceConfigurationForm
        '
        Me.AcceptButton = Me.FormOKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.FormCancelButton
        Me.ClientSize = New System.Drawing.Size(581, 372)
        Me.Controls.Add(Me.TestConnectionButton)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.Label13)
        Me.MinimumSize = New System.Drawing.Size(536, 352)
        Me.Name = "DataSourceConfigurationForm"
        Me.Text = "Edit Data Source"
        Me.MainTabControl.ResumeLayout(False)
        Me.ConnectionTabPage.ResumeLayout(False)
        Me.ExcelPanel.ResumeLayout(False)
        CType(Me.ExcelVersionNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GenericPanel.ResumeLayout(False)
        Me.GenericPanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.DatabasePanel.ResumeLayout(False)
        Me.DatabasePanel.PerformLayout()
        Me.NetworkPanel.ResumeLayout(False)
        Me.NetworkPanel.PerformLayout()
        Me.CatalogPanel.ResumeLayout(False)
        Me.CatalogPanel.PerformLayout()
        Me.UsernamePanel.ResumeLayout(False)
        Me.UsernamePanel.PerformLayout()
        Me.DescPanel.ResumeLayout(False)
        Me.DescPanel.PerformLayout()
        Me.AdvancedTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
