Partial Class DataSourceObjectBrowserForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataSourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ShowOwnersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ObjectContextMenu As System.Windows.Forms.ContextMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceObjectBrowserForm))
        Me.DataSourceTreeView = New System.Windows.Forms.TreeView
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ShowOwnersCheckBox = New System.Windows.Forms.CheckBox
        Me.ObjectContextMenu = New System.Windows.Forms.ContextMenu
        Me.SuspendLayout()
        '
        'DataSourceTreeView
        '
        Me.DataSourceTreeView.AllowDrop = True
        Me.DataSourceTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataSourceTreeView.HideSelection = False
        Me.DataSourceTreeView.ImageIndex = 0
        Me.DataSourceTreeView.ImageList = Me.ImageList16
        Me.DataSourceTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DataSourceTreeView.Name = "DataSourceTreeView"
        Me.DataSourceTreeView.SelectedImageIndex = 0
        Me.DataSourceTreeView.Size = New System.Drawing.Size(536, 293)
        Me.DataSourceTreeView.TabIndex = 0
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
        '
        'ShowOwnersCheckBox
        '
        Me.ShowOwnersCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShowOwnersCheckBox.Checked = True
        Me.ShowOwnersCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowOwnersCheckBox.Location = New System.Drawing.Point(8, 264)
        Me.ShowOwnersCheckBox.Name = "ShowOwnersCheckBox"
        Me.ShowOwnersCheckBox.Size = New System.Drawing.Size(104, 24)
        Me.ShowOwnersCheckBox.TabIndex = 1
        Me.ShowOwnersCheckBox.Text = "Show Owners"
        Me.ShowOwnersCheckBox.Visible = False
        '
        'DataSourceObjectBrowserForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 293)
        Me.Controls.Add(Me.DataSourceTreeView)
        Me.Controls.Add(Me.ShowOwnersCheckBox)
        Me.Name = "DataSourceObjectBrowserForm"
        Me.Text = "DataSourceObjectBrowserForm"
        Me.ResumeLayout(False)

    End Sub

End Class
