<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryConnectionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ConnectionsMRUListView As System.Windows.Forms.ListView
    Friend WithEvents OpenStandardRepFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StandardRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NewConnectionButton As System.Windows.Forms.Button
    Friend WithEvents OpenConnectionButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents EnterpriseOracleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EnterpriseSqlServerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RecentTabControl As System.Windows.Forms.TabControl
    Friend WithEvents RecentTabPage As System.Windows.Forms.TabPage
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button
    Friend WithEvents CancelButton2 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NewTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CreateOracleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateSqlServerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateStandardRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CreateNewButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton3 As System.Windows.Forms.Button
    Friend WithEvents CreateStandardRepFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ExistingTabPage As System.Windows.Forms.TabPage
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositoryConnectionForm))
        Me.NewConnectionButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.ConnectionsMRUListView = New System.Windows.Forms.ListView
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenStandardRepFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.StandardRadioButton = New System.Windows.Forms.RadioButton
        Me.OpenConnectionButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.EnterpriseOracleRadioButton = New System.Windows.Forms.RadioButton
        Me.EnterpriseSqlServerRadioButton = New System.Windows.Forms.RadioButton
        Me.RecentTabControl = New System.Windows.Forms.TabControl
        Me.RecentTabPage = New System.Windows.Forms.TabPage
        Me.CancelButton1 = New System.Windows.Forms.Button
        Me.ExistingTabPage = New System.Windows.Forms.TabPage
        Me.Label5 = New System.Windows.Forms.Label
        Me.CancelButton2 = New System.Windows.Forms.Button
        Me.NewTabPage = New System.Windows.Forms.TabPage
        Me.CreateNewButton = New System.Windows.Forms.Button
        Me.CancelButton3 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.CreateOracleRadioButton = New System.Windows.Forms.RadioButton
        Me.CreateSqlServerRadioButton = New System.Windows.Forms.RadioButton
        Me.CreateStandardRadioButton = New System.Windows.Forms.RadioButton
        Me.CreateStandardRepFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.RecentTabControl.SuspendLayout()
        Me.RecentTabPage.SuspendLayout()
        Me.ExistingTabPage.SuspendLayout()
        Me.NewTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'NewConnectionButton
        '
        Me.NewConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewConnectionButton.Location = New System.Drawing.Point(384, 208)
        Me.NewConnectionButton.Name = "NewConnectionButton"
        Me.NewConnectionButton.Size = New System.Drawing.Size(75, 23)
        Me.NewConnectionButton.TabIndex = 5
        Me.NewConnectionButton.Text = "Open"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Open a different connection"
        '
        'ConnectionsMRUListView
        '
        Me.ConnectionsMRUListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectionsMRUListView.HideSelection = False
        Me.ConnectionsMRUListView.Location = New System.Drawing.Point(8, 8)
        Me.ConnectionsMRUListView.Name = "ConnectionsMRUListView"
        Me.ConnectionsMRUListView.Size = New System.Drawing.Size(528, 189)
        Me.ConnectionsMRUListView.SmallImageList = Me.ImageList16
        Me.ConnectionsMRUListView.TabIndex = 0
        Me.ConnectionsMRUListView.UseCompatibleStateImageBehavior = False
        Me.ConnectionsMRUListView.View = System.Windows.Forms.View.Details
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        '
        'OpenStandardRepFileDialog
        '
        Me.OpenStandardRepFileDialog.CheckFileExists = False
        Me.OpenStandardRepFileDialog.DefaultExt = "dwb"
        Me.OpenStandardRepFileDialog.Filter = "Data Work Book|*.dwb"
        Me.OpenStandardRepFileDialog.Title = "Open Repository"
        '
        'StandardRadioButton
        '
        Me.StandardRadioButton.Checked = True
        Me.StandardRadioButton.Location = New System.Drawing.Point(48, 40)
        Me.StandardRadioButton.Name = "StandardRadioButton"
        Me.StandardRadioButton.Size = New System.Drawing.Size(184, 24)
        Me.StandardRadioButton.TabIndex = 2
        Me.StandardRadioButton.TabStop = True
        Me.StandardRadioButton.Text = "Standard"
        '
        'OpenConnectionButton
        '
        Me.OpenConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenConnectionButton.Enabled = False
        Me.OpenConnectionButton.Location = New System.Drawing.Point(384, 208)
        Me.OpenConnectionButton.Name = "OpenConnectionButton"
        Me.OpenConnectionButton.Size = New System.Drawing.Size(75, 23)
        Me.OpenConnectionButton.TabIndex = 1
        Me.OpenConnectionButton.Text = "Open"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(40, 205)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 23)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Open a recent connection"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.ImageIndex = 0
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(8, 205)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.ImageIndex = 1
        Me.Label4.ImageList = Me.ImageList24
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 13
        '
        'EnterpriseOracleRadioButton
        '
        Me.EnterpriseOracleRadioButton.Location = New System.Drawing.Point(48, 112)
        Me.EnterpriseOracleRadioButton.Name = "EnterpriseOracleRadioButton"
        Me.EnterpriseOracleRadioButton.Size = New System.Drawing.Size(184, 24)
        Me.EnterpriseOracleRadioButton.TabIndex = 4
        Me.EnterpriseOracleRadioButton.Text = "Enterprise on Oracle"
        '
        'EnterpriseSqlServerRadioButton
        '
        Me.EnterpriseSqlServerRadioButton.Location = New System.Drawing.Point(48, 88)
        Me.EnterpriseSqlServerRadioButton.Name = "EnterpriseSqlServerRadioButton"
        Me.EnterpriseSqlServerRadioButton.Size = New System.Drawing.Size(184, 24)
        Me.EnterpriseSqlServerRadioButton.TabIndex = 3
        Me.EnterpriseSqlServerRadioButton.Text = "Enterprise on SQL Server"
        '
        'RecentTabControl
        '
        Me.RecentTabControl.Controls.Add(Me.RecentTabPage)
        Me.RecentTabControl.Controls.Add(Me.ExistingTabPage)
        Me.RecentTabControl.Controls.Add(Me.NewTabPage)
        Me.RecentTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecentTabControl.Location = New System.Drawing.Point(0, 0)
        Me.RecentTabControl.Name = "RecentTabControl"
        Me.RecentTabControl.SelectedIndex = 0
        Me.RecentTabControl.Size = New System.Drawing.Size(552, 261)
        Me.RecentTabControl.TabIndex = 14
        '
        'RecentTabPage
        '
        Me.RecentTabPage.Controls.Add(Me.CancelButton1)
        Me.RecentTabPage.Controls.Add(Me.OpenConnectionButton)
        Me.RecentTabPage.Controls.Add(Me.Label1)
        Me.RecentTabPage.Controls.Add(Me.ConnectionsMRUListView)
        Me.RecentTabPage.Controls.Add(Me.Label3)
        Me.RecentTabPage.Location = New System.Drawing.Point(4, 22)
        Me.RecentTabPage.Name = "RecentTabPage"
        Me.RecentTabPage.Size = New System.Drawing.Size(544, 235)
        Me.RecentTabPage.TabIndex = 0
        Me.RecentTabPage.Text = "Recent"
        '
        'CancelButton1
        '
        Me.CancelButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton1.Location = New System.Drawing.Point(464, 208)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton1.TabIndex = 13
        Me.CancelButton1.Text = "Cancel"
        '
        'ExistingTabPage
        '
        Me.ExistingTabPage.Controls.Add(Me.Label5)
        Me.ExistingTabPage.Controls.Add(Me.CancelButton2)
        Me.ExistingTabPage.Controls.Add(Me.Label4)
        Me.ExistingTabPage.Controls.Add(Me.EnterpriseOracleRadioButton)
        Me.ExistingTabPage.Controls.Add(Me.EnterpriseSqlServerRadioButton)
        Me.ExistingTabPage.Controls.Add(Me.NewConnectionButton)
        Me.ExistingTabPage.Controls.Add(Me.Label2)
        Me.ExistingTabPage.Controls.Add(Me.StandardRadioButton)
        Me.ExistingTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ExistingTabPage.Name = "ExistingTabPage"
        Me.ExistingTabPage.Size = New System.Drawing.Size(544, 235)
        Me.ExistingTabPage.TabIndex = 1
        Me.ExistingTabPage.Text = "Existing"
        '
        'Label5
        '
        Me.Label5.ImageIndex = 0
        Me.Label5.ImageList = Me.ImageList24
        Me.Label5.Location = New System.Drawing.Point(8, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 15
        '
        'CancelButton2
        '
        Me.CancelButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton2.Location = New System.Drawing.Point(464, 208)
        Me.CancelButton2.Name = "CancelButton2"
        Me.CancelButton2.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton2.TabIndex = 14
        Me.CancelButton2.Text = "Cancel"
        '
        'NewTabPage
        '
        Me.NewTabPage.Controls.Add(Me.CreateNewButton)
        Me.NewTabPage.Controls.Add(Me.CancelButton3)
        Me.NewTabPage.Controls.Add(Me.Label7)
        Me.NewTabPage.Controls.Add(Me.Label8)
        Me.NewTabPage.Controls.Add(Me.Label6)
        Me.NewTabPage.Controls.Add(Me.CreateOracleRadioButton)
        Me.NewTabPage.Controls.Add(Me.CreateSqlServerRadioButton)
        Me.NewTabPage.Controls.Add(Me.CreateStandardRadioButton)
        Me.NewTabPage.Location = New System.Drawing.Point(4, 22)
        Me.NewTabPage.Name = "NewTabPage"
        Me.NewTabPage.Size = New System.Drawing.Size(544, 235)
        Me.NewTabPage.TabIndex = 2
        Me.NewTabPage.Text = "New"
        '
        'CreateNewButton
        '
        Me.CreateNewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateNewButton.Location = New System.Drawing.Point(384, 208)
        Me.CreateNewButton.Name = "CreateNewButton"
        Me.CreateNewButton.Size = New System.Drawing.Size(75, 23)
        Me.CreateNewButton.TabIndex = 19
        Me.CreateNewButton.Text = "Create"
        '
        'CancelButton3
        '
        Me.CancelButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton3.Location = New System.Drawing.Point(464, 208)
        Me.CancelButton3.Name = "CancelButton3"
        Me.CancelButton3.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton3.TabIndex = 18
        Me.CancelButton3.Text = "Cancel"
        '
        'Label7
        '
        Me.Label7.ImageIndex = 0
        Me.Label7.ImageList = Me.ImageList24
        Me.Label7.Location = New System.Drawing.Point(8, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 24)
        Me.Label7.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.ImageIndex = 1
        Me.Label8.ImageList = Me.ImageList24
        Me.Label8.Location = New System.Drawing.Point(8, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 24)
        Me.Label8.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(256, 23)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Which kind of repository would you like to create?"
        '
        'CreateOracleRadioButton
        '
        Me.CreateOracleRadioButton.Location = New System.Drawing.Point(48, 112)
        Me.CreateOracleRadioButton.Name = "CreateOracleRadioButton"
        Me.CreateOracleRadioButton.Size = New System.Drawing.Size(248, 24)
        Me.CreateOracleRadioButton.TabIndex = 10
        Me.CreateOracleRadioButton.Text = "Enterprise on Oracle"
        '
        'CreateSqlServerRadioButton
        '
        Me.CreateSqlServerRadioButton.Location = New System.Drawing.Point(48, 88)
        Me.CreateSqlServerRadioButton.Name = "CreateSqlServerRadioButton"
        Me.CreateSqlServerRadioButton.Size = New System.Drawing.Size(248, 24)
        Me.CreateSqlServerRadioButton.TabIndex = 9
        Me.CreateSqlServerRadioButton.Text = "Enterprise on SQL Server"
        '
        'CreateStandardRadioButton
        '
        Me.CreateStandardRadioButton.Checked = True
        Me.CreateStandardRadioButton.Location = New System.Drawing.Point(48, 40)
        Me.CreateStandardRadioButton.Name = "CreateStandardRadioButton"
        Me.CreateStandardRadioButton.Size = New System.Drawing.Size(248, 24)
        Me.CreateStandardRadioButton.TabIndex = 8
        Me.CreateStandardRadioButton.TabStop = True
        Me.CreateStandardRadioButton.Text = "Standard"
        '
        'CreateStandardRepFileDialog
        '
        Me.CreateStandardRepFileDialog.DefaultExt = "dwb"
        Me.CreateStandardRepFileDialog.Filter = "Data Work Book|*.dwb"
        Me.CreateStandardRepFileDialog.RestoreDirectory = True
        Me.CreateStandardRepFileDialog.Title = "Create new Repository"
        '
        'RepositoryConnectionForm
        '
        Me.ClientSize = New System.Drawing.Size(552, 261)
        Me.Controls.Add(Me.RecentTabControl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RepositoryConnectionForm"
        Me.Text = "Open Repository"
        Me.RecentTabControl.ResumeLayout(False)
        Me.RecentTabPage.ResumeLayout(False)
        Me.ExistingTabPage.ResumeLayout(False)
        Me.NewTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
