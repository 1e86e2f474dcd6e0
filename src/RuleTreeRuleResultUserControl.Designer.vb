<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeRuleResultUserControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeRuleResultUserControl))
        Me.Grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.RowCountTextBox = New System.Windows.Forms.TextBox
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.ChartToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.Grid.Images.Add(CType(resources.GetObject("Grid.Images"), System.Drawing.Image))
        Me.Grid.Location = New System.Drawing.Point(0, 34)
        Me.Grid.Name = "Grid"
        Me.Grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.Grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.Grid.PreviewInfo.ZoomFactor = 75
        Me.Grid.PrintInfo.PageSettings = CType(resources.GetObject("Grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.Grid.Size = New System.Drawing.Size(464, 254)
        Me.Grid.TabIndex = 0
        Me.Grid.Text = "C1TrueDBGrid1"
        Me.Grid.PropBag = resources.GetString("Grid.PropBag")
        '
        'RowCountTextBox
        '
        Me.RowCountTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowCountTextBox.Location = New System.Drawing.Point(0, 288)
        Me.RowCountTextBox.Name = "RowCountTextBox"
        Me.RowCountTextBox.ReadOnly = True
        Me.RowCountTextBox.Size = New System.Drawing.Size(464, 20)
        Me.RowCountTextBox.TabIndex = 29
        Me.RowCountTextBox.Text = "Rows"
        Me.RowCountTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChartToolStripButton, Me.CopyToolStripButton})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(464, 31)
        Me.ToolStrip.TabIndex = 30
        Me.ToolStrip.Text = "ToolStrip1"
        '
        'ChartToolStripButton
        '
        Me.ChartToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChartToolStripButton.Image = CType(resources.GetObject("ChartToolStripButton.Image"), System.Drawing.Image)
        Me.ChartToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ChartToolStripButton.Name = "ChartToolStripButton"
        Me.ChartToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.ChartToolStripButton.Text = "ToolStripButton2"
        Me.ChartToolStripButton.ToolTipText = "Chart"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyToolStripButton.Image = My.Resources.Resources.copy
        Me.CopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        Me.CopyToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CopyToolStripButton.Text = "Copy"
        '
        'RuleTreeRuleResultUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.RowCountTextBox)
        Me.Controls.Add(Me.Grid)
        Me.Name = "RuleTreeRuleResultUserControl"
        Me.Size = New System.Drawing.Size(464, 312)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents RowCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ChartToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton

End Class
