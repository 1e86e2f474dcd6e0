<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeStatisticsSummaryUserControl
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
        Me.ExportCheckBox = New System.Windows.Forms.CheckBox
        Me.DescTextBox = New System.Windows.Forms.TextBox
        Me.AggregatesGridContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditRuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditSubRulesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.AddSubRuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddElseSubRuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddSeparatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.EditAggregatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditCutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditPasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AggPanel = New System.Windows.Forms.Panel
        Me.AggregatesGridContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExportCheckBox
        '
        Me.ExportCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportCheckBox.AutoSize = True
        Me.ExportCheckBox.Location = New System.Drawing.Point(115, 5)
        Me.ExportCheckBox.Name = "ExportCheckBox"
        Me.ExportCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.ExportCheckBox.TabIndex = 0
        Me.ExportCheckBox.UseVisualStyleBackColor = True
        '
        'DescTextBox
        '
        Me.DescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.DescTextBox.Location = New System.Drawing.Point(3, 3)
        Me.DescTextBox.Name = "DescTextBox"
        Me.DescTextBox.Size = New System.Drawing.Size(106, 20)
        Me.DescTextBox.TabIndex = 1
        '
        'AggregatesGridContextMenuStrip
        '
        Me.AggregatesGridContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditRuleToolStripMenuItem, Me.EditSubRulesToolStripMenuItem, Me.ToolStripSeparator5, Me.AddSubRuleToolStripMenuItem, Me.AddElseSubRuleToolStripMenuItem, Me.AddSeparatorToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator3, Me.EditAggregatesToolStripMenuItem, Me.ToolStripSeparator1, Me.EditToolStripMenuItem, Me.ToolStripSeparator2, Me.RefreshToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowDataToolStripMenuItem})
        Me.AggregatesGridContextMenuStrip.Name = "ContextMenuStrip1"
        Me.AggregatesGridContextMenuStrip.Size = New System.Drawing.Size(167, 254)
        '
        'EditRuleToolStripMenuItem
        '
        Me.EditRuleToolStripMenuItem.Name = "EditRuleToolStripMenuItem"
        Me.EditRuleToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EditRuleToolStripMenuItem.Text = "Edit Rule"
        '
        'EditSubRulesToolStripMenuItem
        '
        Me.EditSubRulesToolStripMenuItem.Name = "EditSubRulesToolStripMenuItem"
        Me.EditSubRulesToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EditSubRulesToolStripMenuItem.Text = "Edit Sub Rules"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(163, 6)
        '
        'AddSubRuleToolStripMenuItem
        '
        Me.AddSubRuleToolStripMenuItem.Name = "AddSubRuleToolStripMenuItem"
        Me.AddSubRuleToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AddSubRuleToolStripMenuItem.Text = "Add Sub Rule"
        '
        'AddElseSubRuleToolStripMenuItem
        '
        Me.AddElseSubRuleToolStripMenuItem.Name = "AddElseSubRuleToolStripMenuItem"
        Me.AddElseSubRuleToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AddElseSubRuleToolStripMenuItem.Text = "Add Else Sub Rule"
        '
        'AddSeparatorToolStripMenuItem
        '
        Me.AddSeparatorToolStripMenuItem.Name = "AddSeparatorToolStripMenuItem"
        Me.AddSeparatorToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AddSeparatorToolStripMenuItem.Text = "Add Separator"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(163, 6)
        '
        'EditAggregatesToolStripMenuItem
        '
        Me.EditAggregatesToolStripMenuItem.Name = "EditAggregatesToolStripMenuItem"
        Me.EditAggregatesToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EditAggregatesToolStripMenuItem.Text = "Edit Aggregates"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditCutToolStripMenuItem, Me.EditCopyToolStripMenuItem, Me.EditPasteToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'EditCutToolStripMenuItem
        '
        Me.EditCutToolStripMenuItem.Name = "EditCutToolStripMenuItem"
        Me.EditCutToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.EditCutToolStripMenuItem.Text = "Cut"
        '
        'EditCopyToolStripMenuItem
        '
        Me.EditCopyToolStripMenuItem.Name = "EditCopyToolStripMenuItem"
        Me.EditCopyToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.EditCopyToolStripMenuItem.Text = "Copy"
        '
        'EditPasteToolStripMenuItem
        '
        Me.EditPasteToolStripMenuItem.Name = "EditPasteToolStripMenuItem"
        Me.EditPasteToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.EditPasteToolStripMenuItem.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(163, 6)
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.ShortcutKeyDisplayString = "F5"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(163, 6)
        '
        'ShowDataToolStripMenuItem
        '
        Me.ShowDataToolStripMenuItem.Name = "ShowDataToolStripMenuItem"
        Me.ShowDataToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ShowDataToolStripMenuItem.Text = "Show Data"
        '
        'AggPanel
        '
        Me.AggPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AggPanel.BackColor = System.Drawing.SystemColors.Control
        Me.AggPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AggPanel.ContextMenuStrip = Me.AggregatesGridContextMenuStrip
        Me.AggPanel.Location = New System.Drawing.Point(3, 29)
        Me.AggPanel.Name = "AggPanel"
        Me.AggPanel.Size = New System.Drawing.Size(127, 16)
        Me.AggPanel.TabIndex = 2
        '
        'RuleTreeStatisticsSummaryUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AggPanel)
        Me.Controls.Add(Me.DescTextBox)
        Me.Controls.Add(Me.ExportCheckBox)
        Me.MinimumSize = New System.Drawing.Size(100, 0)
        Me.Name = "RuleTreeStatisticsSummaryUserControl"
        Me.Size = New System.Drawing.Size(133, 48)
        Me.AggregatesGridContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AggregatesGridContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditRuleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditAggregatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSubRuleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddElseSubRuleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSeparatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditPasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AggPanel As System.Windows.Forms.Panel
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditSubRulesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator

End Class
