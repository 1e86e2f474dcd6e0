<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryObjectSearchAttributesUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PropertiesDataGridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents PropertiesTrueDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositoryObjectSearchAttributesUserControl))
        Me.PropertiesDataGridContextMenu = New System.Windows.Forms.ContextMenu
        Me.PropertiesTrueDBGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        CType(Me.PropertiesTrueDBGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PropertiesTrueDBGrid
        '
        Me.PropertiesTrueDBGrid.AllowHorizontalSplit = True
        Me.PropertiesTrueDBGrid.AllowVerticalSplit = True
        Me.PropertiesTrueDBGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PropertiesTrueDBGrid.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        Me.PropertiesTrueDBGrid.ContextMenu = Me.PropertiesDataGridContextMenu
        Me.PropertiesTrueDBGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.PropertiesTrueDBGrid.Images.Add(CType(resources.GetObject("PropertiesTrueDBGrid.Images"), System.Drawing.Image))
        Me.PropertiesTrueDBGrid.Location = New System.Drawing.Point(32, 24)
        Me.PropertiesTrueDBGrid.Name = "PropertiesTrueDBGrid"
        Me.PropertiesTrueDBGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.PropertiesTrueDBGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.PropertiesTrueDBGrid.PreviewInfo.ZoomFactor = 75
        Me.PropertiesTrueDBGrid.PrintInfo.PageSettings = CType(resources.GetObject("PropertiesTrueDBGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.PropertiesTrueDBGrid.Size = New System.Drawing.Size(207, 186)
        Me.PropertiesTrueDBGrid.TabIndex = 0
        Me.PropertiesTrueDBGrid.Text = "C1TrueDBGrid1"
        Me.PropertiesTrueDBGrid.PropBag = resources.GetString("PropertiesTrueDBGrid.PropBag")
        '
        'RepositoryObjectSearchAttributesUserControl
        '
        Me.Controls.Add(Me.PropertiesTrueDBGrid)
        Me.Name = "RepositoryObjectSearchAttributesUserControl"
        Me.Size = New System.Drawing.Size(294, 240)
        CType(Me.PropertiesTrueDBGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
