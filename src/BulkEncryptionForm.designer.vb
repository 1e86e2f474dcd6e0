<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkEncryptionForm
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BulkEncryptionForm))
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label4 = New System.Windows.Forms.Label
        Me.ConvertButton = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SourceRepositoryFolderControl = New Replay.RepositoryFolderControl
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl = New Replay.RepositoryObjectEncryptionSettingsPropertiesUserControl
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LargeImageList
        '
        Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeImageList.Images.SetKeyName(0, "")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 23)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Migrate to this"
        '
        'ConvertButton
        '
        Me.ConvertButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConvertButton.Location = New System.Drawing.Point(368, 464)
        Me.ConvertButton.Name = "ConvertButton"
        Me.ConvertButton.Size = New System.Drawing.Size(75, 23)
        Me.ConvertButton.TabIndex = 21
        Me.ConvertButton.Text = "Convert"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SourceRepositoryFolderControl)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(528, 456)
        Me.SplitContainer1.SplitterDistance = 179
        Me.SplitContainer1.TabIndex = 27
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(448, 464)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 28
        Me.CloseButton.Text = "Close"
        '
        'SourceRepositoryFolderControl
        '
        Me.SourceRepositoryFolderControl.AllowEdits = True
        Me.SourceRepositoryFolderControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceRepositoryFolderControl.Folder = Nothing
        Me.SourceRepositoryFolderControl.FolderGenerator = Nothing
        Me.SourceRepositoryFolderControl.Location = New System.Drawing.Point(0, 0)
        Me.SourceRepositoryFolderControl.Name = "SourceRepositoryFolderControl"
        Me.SourceRepositoryFolderControl.PropertiesPanelVisible = False
        Me.SourceRepositoryFolderControl.Size = New System.Drawing.Size(528, 179)
        Me.SourceRepositoryFolderControl.State = Nothing
        Me.SourceRepositoryFolderControl.StatusBarVisible = False
        Me.SourceRepositoryFolderControl.TabIndex = 0
        Me.SourceRepositoryFolderControl.ToolBarVisible = False
        '
        'TargetRepositoryObjectEncryptionSettingsPropertiesUserControl
        '
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.Location = New System.Drawing.Point(8, 28)
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.Name = "TargetRepositoryObjectEncryptionSettingsPropertiesUserControl"
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.Size = New System.Drawing.Size(512, 236)
        Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.TabIndex = 25
        '
        'BulkEncryptionForm
        '
        Me.AcceptButton = Me.ConvertButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(530, 494)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ConvertButton)
        Me.Name = "BulkEncryptionForm"
        Me.Text = "Migrate to a different passphrase"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ConvertButton As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SourceRepositoryFolderControl As Replay.RepositoryFolderControl
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents TargetRepositoryObjectEncryptionSettingsPropertiesUserControl As Replay.RepositoryObjectEncryptionSettingsPropertiesUserControl
End Class
