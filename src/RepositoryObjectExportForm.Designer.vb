<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryObjectExportForm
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

    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FromRepLabel As System.Windows.Forms.Label
    Friend WithEvents ToRepLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FolderControl As Replay.RepositoryFolderControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RepositoryObjectExportForm))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.FromRepLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToRepLabel = New System.Windows.Forms.Label
        Me.ExportButton = New System.Windows.Forms.Button
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FolderControl = New Replay.RepositoryFolderControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ImageList24
        '
        Me.ImageList24.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList24.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label3
        '
        Me.Label3.ImageIndex = 0
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 14
        '
        'FromRepLabel
        '
        Me.FromRepLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FromRepLabel.Location = New System.Drawing.Point(40, 16)
        Me.FromRepLabel.Name = "FromRepLabel"
        Me.FromRepLabel.Size = New System.Drawing.Size(512, 23)
        Me.FromRepLabel.TabIndex = 13
        Me.FromRepLabel.Text = "Exporting from "
        Me.FromRepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.ImageIndex = 0
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(560, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 15
        '
        'ToRepLabel
        '
        Me.ToRepLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToRepLabel.Location = New System.Drawing.Point(40, 40)
        Me.ToRepLabel.Name = "ToRepLabel"
        Me.ToRepLabel.Size = New System.Drawing.Size(512, 23)
        Me.ToRepLabel.TabIndex = 16
        Me.ToRepLabel.Text = "exporting to "
        Me.ToRepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExportButton
        '
        Me.ExportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExportButton.Location = New System.Drawing.Point(432, 344)
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.TabIndex = 17
        Me.ExportButton.Text = "Export"
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(512, 344)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.TabIndex = 18
        Me.FormCancelButton.Text = "Cancel"
        '
        'FolderControl
        '
        Me.FolderControl.AllowEdits = False
        Me.FolderControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderControl.FixedDisplayColumns = Nothing
        Me.FolderControl.Folder = Nothing
        Me.FolderControl.Location = New System.Drawing.Point(8, 104)
        Me.FolderControl.Name = "FolderControl"
        Me.FolderControl.PropertiesPanelVisible = False
        Me.FolderControl.Size = New System.Drawing.Size(576, 232)
        Me.FolderControl.StatusBarVisible = False
        Me.FolderControl.TabIndex = 19
        Me.FolderControl.ToolBarVisible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 23)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Exporting these objects"
        '
        'Label4
        '
        Me.Label4.ImageIndex = 1
        Me.Label4.ImageList = Me.ImageList24
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 21
        '
        'RepositoryObjectExportForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.FormCancelButton
        Me.ClientSize = New System.Drawing.Size(592, 373)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FolderControl)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.ToRepLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.FromRepLabel)
        Me.Name = "RepositoryObjectExportForm"
        Me.Text = "Export"
        Me.ResumeLayout(False)

    End Sub

End Class
