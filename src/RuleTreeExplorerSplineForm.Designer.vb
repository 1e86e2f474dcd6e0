<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeExplorerSplineForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeExplorerSplineForm))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ShowSourceToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CreateXMToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DescToolStripItem = New Replay.ToolStripRepositoryObjectDescription
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "disk_blue.ico")
        Me.ImageList24.Images.SetKeyName(1, "add2.ico")
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStripButton, Me.ShowSourceToolStripButton, Me.CreateXMToolStripButton, Me.DescToolStripItem})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(681, 31)
        Me.MainToolStrip.TabIndex = 11
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = My.Resources.Resources.disk_blue
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SaveToolStripButton.Text = "ToolStripButton1"
        Me.SaveToolStripButton.ToolTipText = "Save"
        '
        'ShowSourceToolStripButton
        '
        Me.ShowSourceToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShowSourceToolStripButton.Image = My.Resources.Resources.table
        Me.ShowSourceToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowSourceToolStripButton.Name = "ShowSourceToolStripButton"
        Me.ShowSourceToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ShowSourceToolStripButton.Text = "ToolStripButton1"
        Me.ShowSourceToolStripButton.ToolTipText = "Show Source Object"
        '
        'CreateXMToolStripButton
        '
        Me.CreateXMToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CreateXMToolStripButton.Image = My.Resources.Resources.branch
        Me.CreateXMToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateXMToolStripButton.Name = "CreateXMToolStripButton"
        Me.CreateXMToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CreateXMToolStripButton.Text = "ToolStripButton1"
        Me.CreateXMToolStripButton.ToolTipText = "Create model for checked nodes"
        '
        'DescToolStripItem
        '
        Me.DescToolStripItem.Name = "DescToolStripItem"
        Me.DescToolStripItem.Object = Nothing
        Me.DescToolStripItem.Size = New System.Drawing.Size(164, 28)
        Me.DescToolStripItem.Text = "ToolStripRepositoryObjectDescription1"
        '
        'RuleTreeExplorerSplineForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 436)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "RuleTreeExplorerSplineForm"
        Me.Text = "New Segmentation"
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DescToolStripItem As Replay.ToolStripRepositoryObjectDescription
    Friend WithEvents CreateXMToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShowSourceToolStripButton As System.Windows.Forms.ToolStripButton


End Class
