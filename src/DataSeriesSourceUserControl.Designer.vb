<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSeriesSourceUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SourceObjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjectDescriptionToolStripSpringTextBox As CitrusWindowsControlLib.ToolStripSpringTextBox
    Friend WithEvents AddToolStripButton As System.Windows.Forms.ToolStripButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSeriesSourceUserControl))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.SourceObjectToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ObjectDescriptionToolStripSpringTextBox = New CitrusWindowsControlLib.ToolStripSpringTextBox
        Me.AddToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceObjectToolStripButton, Me.ObjectDescriptionToolStripSpringTextBox, Me.AddToolStripButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(456, 31)
        Me.MainToolStrip.TabIndex = 12
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'SourceObjectToolStripButton
        '
        Me.SourceObjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SourceObjectToolStripButton.Image = My.Resources.Resources.table
        Me.SourceObjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceObjectToolStripButton.Name = "SourceObjectToolStripButton"
        Me.SourceObjectToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SourceObjectToolStripButton.Text = "ToolStripButton1"
        Me.SourceObjectToolStripButton.ToolTipText = "Show Source Object"
        '
        'ObjectDescriptionToolStripSpringTextBox
        '
        Me.ObjectDescriptionToolStripSpringTextBox.Name = "ObjectDescriptionToolStripSpringTextBox"
        Me.ObjectDescriptionToolStripSpringTextBox.Size = New System.Drawing.Size(366, 31)
        '
        'AddToolStripButton
        '
        Me.AddToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddToolStripButton.Image = My.Resources.Resources.add2
        Me.AddToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddToolStripButton.Name = "AddToolStripButton"
        Me.AddToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.AddToolStripButton.Text = "ToolStripButton1"
        Me.AddToolStripButton.ToolTipText = "Add new data series"
        '
        'DataSeriesSourceUserControl
        '
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "DataSeriesSourceUserControl"
        Me.Size = New System.Drawing.Size(456, 32)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
