<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComparisonMappingFunctionPaletteUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PaletteTreeView As System.Windows.Forms.TreeView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PaletteTreeView = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'PaletteTreeView
        '
        Me.PaletteTreeView.ImageIndex = -1
        Me.PaletteTreeView.Location = New System.Drawing.Point(8, 16)
        Me.PaletteTreeView.Name = "PaletteTreeView"
        Me.PaletteTreeView.SelectedImageIndex = -1
        Me.PaletteTreeView.TabIndex = 0
        '
        'ComparisonMappingFunctionPaletteUserControl_vb
        '
        Me.Controls.Add(Me.PaletteTreeView)
        Me.Name = "ComparisonMappingFunctionPaletteUserControl_vb"
        Me.Size = New System.Drawing.Size(184, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
