<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CreateDatabaseSqlServerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UserTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IntegratedSecurityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SqlServerDataFileSpecUserControl As SqlServerFileSpecUserControl
    Friend WithEvents SqlServerLogFileSpecUserControl As SqlServerFileSpecUserControl
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DatabaseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileSpecTabControl As System.Windows.Forms.TabControl
    Friend WithEvents DataFileSpecTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GenerateNewDSCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DropExistingCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateDatabaseSqlServerForm))
        Dim FileSpec1 As Replay.SqlServerDatabaseBuilder.FileSpec = New Replay.SqlServerDatabaseBuilder.FileSpec
        Dim FileSpec2 As Replay.SqlServerDatabaseBuilder.FileSpec = New Replay.SqlServerDatabaseBuilder.FileSpec
        Me.Label7 = New System.Windows.Forms.Label
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label9 = New System.Windows.Forms.Label
        Me.ServerTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.UserTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.IntegratedSecurityCheckBox = New System.Windows.Forms.CheckBox
        Me.SqlServerDataFileSpecUserControl = New Replay.SqlServerFileSpecUserControl
        Me.SqlServerLogFileSpecUserControl = New Replay.SqlServerFileSpecUserControl
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.DatabaseTextBox = New System.Windows.Forms.TextBox
        Me.FileSpecTabControl = New System.Windows.Forms.TabControl
        Me.DataFileSpecTabPage = New System.Windows.Forms.TabPage
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.DropExistingCheckBox = New System.Windows.Forms.CheckBox
        Me.GenerateNewDSCheckBox = New System.Windows.Forms.CheckBox
        Me.FileSpecTabControl.SuspendLayout()
        Me.DataFileSpecTabPage.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.ImageIndex = 1
        Me.Label7.ImageList = Me.LargeImageList
        Me.Label7.Location = New System.Drawing.Point(8, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 24)
        Me.Label7.TabIndex = 13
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
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(48, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 23)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Server"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ServerTextBox
        '
        Me.ServerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServerTextBox.Location = New System.Drawing.Point(144, 24)
        Me.ServerTextBox.Name = "ServerTextBox"
        Me.ServerTextBox.Size = New System.Drawing.Size(456, 20)
        Me.ServerTextBox.TabIndex = 12
        Me.ServerTextBox.Text = "(local)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(304, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Username"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ImageIndex = 0
        Me.Label4.ImageList = Me.LargeImageList
        Me.Label4.Location = New System.Drawing.Point(272, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 17
        '
        'UserTextBox
        '
        Me.UserTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserTextBox.Location = New System.Drawing.Point(376, 56)
        Me.UserTextBox.Name = "UserTextBox"
        Me.UserTextBox.Size = New System.Drawing.Size(136, 20)
        Me.UserTextBox.TabIndex = 16
        Me.UserTextBox.Text = "sa"
        '
        'Label2
        '
        Me.Label2.ImageIndex = 4
        Me.Label2.ImageList = Me.LargeImageList
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 29
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 23)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Conection"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IntegratedSecurityCheckBox
        '
        Me.IntegratedSecurityCheckBox.Checked = True
        Me.IntegratedSecurityCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IntegratedSecurityCheckBox.Location = New System.Drawing.Point(144, 56)
        Me.IntegratedSecurityCheckBox.Name = "IntegratedSecurityCheckBox"
        Me.IntegratedSecurityCheckBox.Size = New System.Drawing.Size(120, 24)
        Me.IntegratedSecurityCheckBox.TabIndex = 31
        Me.IntegratedSecurityCheckBox.Text = "Integrated Security"
        '
        'SqlServerDataFileSpecUserControl
        '
        Me.SqlServerDataFileSpecUserControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SqlServerDataFileSpecUserControl.FileSpec = FileSpec1
        Me.SqlServerDataFileSpecUserControl.Location = New System.Drawing.Point(8, 8)
        Me.SqlServerDataFileSpecUserControl.Name = "SqlServerDataFileSpecUserControl"
        Me.SqlServerDataFileSpecUserControl.Size = New System.Drawing.Size(576, 168)
        Me.SqlServerDataFileSpecUserControl.TabIndex = 32
        '
        'SqlServerLogFileSpecUserControl
        '
        Me.SqlServerLogFileSpecUserControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SqlServerLogFileSpecUserControl.FileSpec = FileSpec2
        Me.SqlServerLogFileSpecUserControl.Location = New System.Drawing.Point(8, 8)
        Me.SqlServerLogFileSpecUserControl.Name = "SqlServerLogFileSpecUserControl"
        Me.SqlServerLogFileSpecUserControl.Size = New System.Drawing.Size(576, 160)
        Me.SqlServerLogFileSpecUserControl.TabIndex = 33
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(536, 352)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 36
        Me.FormCancelButton.Text = "Cancel"
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormOKButton.Location = New System.Drawing.Point(448, 352)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 37
        Me.FormOKButton.Text = "OK"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(48, 96)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 23)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Database Name"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.ImageIndex = 3
        Me.Label10.ImageList = Me.LargeImageList
        Me.Label10.Location = New System.Drawing.Point(8, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 24)
        Me.Label10.TabIndex = 40
        '
        'DatabaseTextBox
        '
        Me.DatabaseTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseTextBox.Location = New System.Drawing.Point(144, 96)
        Me.DatabaseTextBox.Name = "DatabaseTextBox"
        Me.DatabaseTextBox.Size = New System.Drawing.Size(368, 20)
        Me.DatabaseTextBox.TabIndex = 38
        '
        'FileSpecTabControl
        '
        Me.FileSpecTabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FileSpecTabControl.Controls.Add(Me.DataFileSpecTabPage)
        Me.FileSpecTabControl.Controls.Add(Me.TabPage1)
        Me.FileSpecTabControl.Location = New System.Drawing.Point(8, 136)
        Me.FileSpecTabControl.Name = "FileSpecTabControl"
        Me.FileSpecTabControl.SelectedIndex = 0
        Me.FileSpecTabControl.Size = New System.Drawing.Size(600, 208)
        Me.FileSpecTabControl.TabIndex = 41
        '
        'DataFileSpecTabPage
        '
        Me.DataFileSpecTabPage.Controls.Add(Me.SqlServerDataFileSpecUserControl)
        Me.DataFileSpecTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DataFileSpecTabPage.Name = "DataFileSpecTabPage"
        Me.DataFileSpecTabPage.Size = New System.Drawing.Size(592, 182)
        Me.DataFileSpecTabPage.TabIndex = 0
        Me.DataFileSpecTabPage.Text = "Data filespec"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SqlServerLogFileSpecUserControl)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(592, 182)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Log filespec"
        '
        'DropExistingCheckBox
        '
        Me.DropExistingCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DropExistingCheckBox.Checked = True
        Me.DropExistingCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DropExistingCheckBox.Location = New System.Drawing.Point(528, 96)
        Me.DropExistingCheckBox.Name = "DropExistingCheckBox"
        Me.DropExistingCheckBox.Size = New System.Drawing.Size(80, 24)
        Me.DropExistingCheckBox.TabIndex = 42
        Me.DropExistingCheckBox.Text = "Drop first"
        '
        'GenerateNewDSCheckBox
        '
        Me.GenerateNewDSCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GenerateNewDSCheckBox.Checked = True
        Me.GenerateNewDSCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GenerateNewDSCheckBox.Location = New System.Drawing.Point(8, 352)
        Me.GenerateNewDSCheckBox.Name = "GenerateNewDSCheckBox"
        Me.GenerateNewDSCheckBox.Size = New System.Drawing.Size(360, 24)
        Me.GenerateNewDSCheckBox.TabIndex = 43
        Me.GenerateNewDSCheckBox.Text = "Generate a new Data Source for this Database"
        '
        'CreateDatabaseSqlServerForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.FormCancelButton
        Me.ClientSize = New System.Drawing.Size(616, 381)
        Me.Controls.Add(Me.GenerateNewDSCheckBox)
        Me.Controls.Add(Me.DropExistingCheckBox)
        Me.Controls.Add(Me.FileSpecTabControl)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DatabaseTextBox)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.IntegratedSecurityCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UserTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ServerTextBox)
        Me.Name = "CreateDatabaseSqlServerForm"
        Me.Text = "Create new Sql Server database"
        Me.FileSpecTabControl.ResumeLayout(False)
        Me.DataFileSpecTabPage.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
