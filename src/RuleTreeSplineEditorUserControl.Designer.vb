<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeSplineEditorUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeSplineEditorUserControl))
        Me.RulesContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MakeDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.RulesContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'RulesContextMenu
        '
        Me.RulesContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MakeDefaultToolStripMenuItem})
        Me.RulesContextMenu.Name = "RulesContextMenu"
        Me.RulesContextMenu.ShowImageMargin = False
        Me.RulesContextMenu.Size = New System.Drawing.Size(117, 26)
        '
        'MakeDefaultToolStripMenuItem
        '
        Me.MakeDefaultToolStripMenuItem.Name = "MakeDefaultToolStripMenuItem"
        Me.MakeDefaultToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.MakeDefaultToolStripMenuItem.Text = "Make Default"
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "table.png")
        Me.ImageList16.Images.SetKeyName(1, "bullet_ball_glass_blue.png")
        Me.ImageList16.Images.SetKeyName(2, "bullet_ball_glass_red.png")
        '
        'RuleTreeSplineEditorUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Name = "RuleTreeSplineEditorUserControl"
        Me.Size = New System.Drawing.Size(514, 395)
        Me.RulesContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RulesContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MakeDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList

End Class
