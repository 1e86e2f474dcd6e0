<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDatabaseFirebirdForm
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
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents BrowseDataSourceButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DatabaseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GenerateNewDSCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateDatabaseFirebirdForm))
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BrowseDataSourceButton = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.DatabaseTextBox = New System.Windows.Forms.TextBox
        Me.BrowseOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.GenerateNewDSCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'LargeImageList
        '
        Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeImageList.Images.SetKeyName(0, "")
        '
        'BrowseDataSourceButton
        '
        Me.BrowseDataSourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseDataSourceButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BrowseDataSourceButton.Location = New System.Drawing.Point(488, 40)
        Me.BrowseDataSourceButton.Name = "BrowseDataSourceButton"
        Me.BrowseDataSourceButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseDataSourceButton.TabIndex = 10
        Me.BrowseDataSourceButton.Text = "Browse ..."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 23)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Database"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.ImageIndex = 0
        Me.Label6.ImageList = Me.LargeImageList
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 24)
        Me.Label6.TabIndex = 12
        '
        'DatabaseTextBox
        '
        Me.DatabaseTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseTextBox.Location = New System.Drawing.Point(120, 40)
        Me.DatabaseTextBox.Name = "DatabaseTextBox"
        Me.DatabaseTextBox.Size = New System.Drawing.Size(360, 20)
        Me.DatabaseTextBox.TabIndex = 9
        '
        'BrowseOpenFileDialog
        '
        Me.BrowseOpenFileDialog.CheckFileExists = False
        Me.BrowseOpenFileDialog.DefaultExt = "fdb"
        Me.BrowseOpenFileDialog.Filter = "Firebird database (*.fdb)|*.fdb"
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(488, 96)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 14
        Me.FormCancelButton.Text = "Cancel"
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormOKButton.Location = New System.Drawing.Point(408, 96)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 13
        Me.FormOKButton.Text = "OK"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(352, 23)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Edit the connection details and press OK to create the new database"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GenerateNewDSCheckBox
        '
        Me.GenerateNewDSCheckBox.Checked = True
        Me.GenerateNewDSCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GenerateNewDSCheckBox.Location = New System.Drawing.Point(120, 64)
        Me.GenerateNewDSCheckBox.Name = "GenerateNewDSCheckBox"
        Me.GenerateNewDSCheckBox.Size = New System.Drawing.Size(360, 24)
        Me.GenerateNewDSCheckBox.TabIndex = 22
        Me.GenerateNewDSCheckBox.Text = "Generate a new Data Source for this Database"
        '
        'CreateDatabaseFirebirdForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(568, 125)
        Me.Controls.Add(Me.GenerateNewDSCheckBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.BrowseDataSourceButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DatabaseTextBox)
        Me.Name = "CreateDatabaseFirebirdForm"
        Me.Text = "Create Firebird database"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
