<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeRuleCollectionEditorForm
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
        Me.RulesListView = New System.Windows.Forms.ListView
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.CutToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PasteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SortCoverageAscToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SortCoverageDescToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'RulesListView
        '
        Me.RulesListView.AllowDrop = True
        Me.RulesListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesListView.Location = New System.Drawing.Point(1, 34)
        Me.RulesListView.Name = "RulesListView"
        Me.RulesListView.Size = New System.Drawing.Size(292, 217)
        Me.RulesListView.TabIndex = 0
        Me.RulesListView.UseCompatibleStateImageBehavior = False
        Me.RulesListView.View = System.Windows.Forms.View.Details
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.Location = New System.Drawing.Point(218, 257)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 7
        Me.FormCancelButton.Text = "Cancel"
        Me.FormCancelButton.UseVisualStyleBackColor = True
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.Location = New System.Drawing.Point(137, 257)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 6
        Me.FormOKButton.Text = "OK"
        Me.FormOKButton.UseVisualStyleBackColor = True
        '
        'MainToolStrip
        '
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripButton, Me.CopyToolStripButton, Me.PasteToolStripButton, Me.ToolStripSeparator1, Me.SortCoverageAscToolStripButton, Me.SortCoverageDescToolStripButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(296, 31)
        Me.MainToolStrip.TabIndex = 8
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'CutToolStripButton
        '
        Me.CutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CutToolStripButton.Image = My.Resources.Resources.cut
        Me.CutToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CutToolStripButton.Name = "CutToolStripButton"
        Me.CutToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CutToolStripButton.Text = "ToolStripButton1"
        Me.CutToolStripButton.ToolTipText = "Cut"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyToolStripButton.Image = My.Resources.Resources.copy
        Me.CopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        Me.CopyToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.CopyToolStripButton.Text = "ToolStripButton1"
        Me.CopyToolStripButton.ToolTipText = "Copy"
        '
        'PasteToolStripButton
        '
        Me.PasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PasteToolStripButton.Image = My.Resources.Resources.paste
        Me.PasteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteToolStripButton.Name = "PasteToolStripButton"
        Me.PasteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.PasteToolStripButton.Text = "ToolStripButton1"
        Me.PasteToolStripButton.ToolTipText = "Paste"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'SortCoverageAscToolStripButton
        '
        Me.SortCoverageAscToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SortCoverageAscToolStripButton.Image = My.Resources.Resources.sort_ascending
        Me.SortCoverageAscToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SortCoverageAscToolStripButton.Name = "SortCoverageAscToolStripButton"
        Me.SortCoverageAscToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SortCoverageAscToolStripButton.Text = "ToolStripButton1"
        Me.SortCoverageAscToolStripButton.ToolTipText = "Sort Count Ascending"
        '
        'SortCoverageDescToolStripButton
        '
        Me.SortCoverageDescToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SortCoverageDescToolStripButton.Image = My.Resources.Resources.sort_descending
        Me.SortCoverageDescToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SortCoverageDescToolStripButton.Name = "SortCoverageDescToolStripButton"
        Me.SortCoverageDescToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.SortCoverageDescToolStripButton.Text = "ToolStripButton1"
        Me.SortCoverageDescToolStripButton.ToolTipText = "Sort Count Descending"
        '
        'RuleTreeRuleCollectionEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 283)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.RulesListView)
        Me.Name = "RuleTreeRuleCollectionEditorForm"
        Me.Text = "Sub Rules"
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RulesListView As System.Windows.Forms.ListView
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents CutToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SortCoverageAscToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SortCoverageDescToolStripButton As System.Windows.Forms.ToolStripButton
End Class
