<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeDataAggregateUserControl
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
        Me.AggregatesListView = New System.Windows.Forms.ListView
        Me.AggregatesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FormatMaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddColumnListView = New System.Windows.Forms.ListView
        Me.AddFuncListView = New System.Windows.Forms.ListView
        Me.AddNewAggsButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.CascadeCheckBox = New System.Windows.Forms.CheckBox
        Me.AggregatesContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'AggregatesListView
        '
        Me.AggregatesListView.AllowDrop = True
        Me.AggregatesListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AggregatesListView.ContextMenuStrip = Me.AggregatesContextMenuStrip
        Me.AggregatesListView.HideSelection = False
        Me.AggregatesListView.Location = New System.Drawing.Point(272, 34)
        Me.AggregatesListView.Name = "AggregatesListView"
        Me.AggregatesListView.Size = New System.Drawing.Size(180, 225)
        Me.AggregatesListView.TabIndex = 0
        Me.AggregatesListView.UseCompatibleStateImageBehavior = False
        Me.AggregatesListView.View = System.Windows.Forms.View.Details
        '
        'AggregatesContextMenuStrip
        '
        Me.AggregatesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.FormatMaskToolStripMenuItem})
        Me.AggregatesContextMenuStrip.Name = "AggregatesContextMenuStrip"
        Me.AggregatesContextMenuStrip.Size = New System.Drawing.Size(139, 48)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.DeleteToolStripMenuItem.Text = "&Delete"
        '
        'FormatMaskToolStripMenuItem
        '
        Me.FormatMaskToolStripMenuItem.Name = "FormatMaskToolStripMenuItem"
        Me.FormatMaskToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.FormatMaskToolStripMenuItem.Text = "&Format Mask"
        '
        'AddColumnListView
        '
        Me.AddColumnListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddColumnListView.HideSelection = False
        Me.AddColumnListView.Location = New System.Drawing.Point(3, 34)
        Me.AddColumnListView.Name = "AddColumnListView"
        Me.AddColumnListView.Size = New System.Drawing.Size(182, 225)
        Me.AddColumnListView.TabIndex = 1
        Me.AddColumnListView.UseCompatibleStateImageBehavior = False
        Me.AddColumnListView.View = System.Windows.Forms.View.Details
        '
        'AddFuncListView
        '
        Me.AddFuncListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddFuncListView.HideSelection = False
        Me.AddFuncListView.Location = New System.Drawing.Point(191, 35)
        Me.AddFuncListView.Name = "AddFuncListView"
        Me.AddFuncListView.Size = New System.Drawing.Size(75, 224)
        Me.AddFuncListView.TabIndex = 2
        Me.AddFuncListView.UseCompatibleStateImageBehavior = False
        Me.AddFuncListView.View = System.Windows.Forms.View.Details
        '
        'AddNewAggsButton
        '
        Me.AddNewAggsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddNewAggsButton.Location = New System.Drawing.Point(191, 265)
        Me.AddNewAggsButton.Name = "AddNewAggsButton"
        Me.AddNewAggsButton.Size = New System.Drawing.Size(75, 23)
        Me.AddNewAggsButton.TabIndex = 3
        Me.AddNewAggsButton.Text = "Add"
        Me.AddNewAggsButton.UseVisualStyleBackColor = True
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.Location = New System.Drawing.Point(296, 266)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 4
        Me.FormOKButton.Text = "OK"
        Me.FormOKButton.UseVisualStyleBackColor = True
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.Location = New System.Drawing.Point(377, 266)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 5
        Me.FormCancelButton.Text = "Cancel"
        Me.FormCancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(454, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select combinations of multiple columns and aggregates then press Add"
        '
        'CascadeCheckBox
        '
        Me.CascadeCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CascadeCheckBox.Checked = True
        Me.CascadeCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CascadeCheckBox.Location = New System.Drawing.Point(6, 268)
        Me.CascadeCheckBox.Name = "CascadeCheckBox"
        Me.CascadeCheckBox.Size = New System.Drawing.Size(121, 24)
        Me.CascadeCheckBox.TabIndex = 8
        Me.CascadeCheckBox.Text = "Cascade changes"
        Me.CascadeCheckBox.UseVisualStyleBackColor = True
        '
        'RuleTreeDataAggregateUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CascadeCheckBox)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AddColumnListView)
        Me.Controls.Add(Me.AggregatesListView)
        Me.Controls.Add(Me.AddFuncListView)
        Me.Controls.Add(Me.AddNewAggsButton)
        Me.Name = "RuleTreeDataAggregateUserControl"
        Me.Size = New System.Drawing.Size(458, 292)
        Me.AggregatesContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AggregatesListView As System.Windows.Forms.ListView
    Friend WithEvents AddColumnListView As System.Windows.Forms.ListView
    Friend WithEvents AddFuncListView As System.Windows.Forms.ListView
    Friend WithEvents AddNewAggsButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents AggregatesContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CascadeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FormatMaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
