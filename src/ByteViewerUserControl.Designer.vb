<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ByteViewerUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents SaveBytesFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenToolstripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DisplayTypeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AnyFileOpenFileDialog As System.Windows.Forms.OpenFileDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ByteViewerUserControl))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.AnyFileOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveBytesFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.OpenToolstripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DisplayTypeToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "disk_blue.ico")
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolstripButton, Me.SaveToolStripButton, Me.DisplayTypeToolStripDropDownButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(552, 31)
        Me.MainToolStrip.TabIndex = 1
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'OpenToolstripButton
        '
        Me.OpenToolstripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolstripButton.Image = My.Resources.Resources.folder
        Me.OpenToolstripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolstripButton.Name = "OpenToolstripButton"
        Me.OpenToolstripButton.Size = New System.Drawing.Size(28, 28)
        Me.OpenToolstripButton.Text = "ToolStripButton1"
        Me.OpenToolstripButton.ToolTipText = "Open"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = My.Resources.Resources.disk_blue
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SaveToolStripButton.Text = "ToolStripButton2"
        Me.SaveToolStripButton.ToolTipText = "Save"
        '
        'DisplayTypeToolStripDropDownButton
        '
        Me.DisplayTypeToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DisplayTypeToolStripDropDownButton.Image = My.Resources.Resources.text
        Me.DisplayTypeToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DisplayTypeToolStripDropDownButton.Name = "DisplayTypeToolStripDropDownButton"
        Me.DisplayTypeToolStripDropDownButton.Size = New System.Drawing.Size(37, 28)
        Me.DisplayTypeToolStripDropDownButton.Text = "ToolStripDropDownButton1"
        Me.DisplayTypeToolStripDropDownButton.ToolTipText = "Display type"
        '
        'ByteViewerUserControl
        '
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "ByteViewerUserControl"
        Me.Size = New System.Drawing.Size(552, 256)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
