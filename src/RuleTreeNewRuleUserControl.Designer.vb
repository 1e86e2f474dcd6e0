Partial Class RuleTreeNewRuleUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents DataColumnsListBox As System.Windows.Forms.ListBox
    Friend WithEvents DataColumnsContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents NewValuesFilterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents NewRangeFilterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents NewDefaultFilterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ScalarRuleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LOVRuleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultRuleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AddRuleTypeButton As System.Windows.Forms.Button
    Friend WithEvents CancelRuleTypeButton As System.Windows.Forms.Button
    Friend WithEvents AddToChildrenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RuleTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RuleSourceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UseTableRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseViewRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RuleAggregatesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AggNoneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AggCountRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AggInheritRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AddAsSeperateRulesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NotNullRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NullRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DataColumnsListBox = New System.Windows.Forms.ListBox
        Me.DataColumnsContextMenu = New System.Windows.Forms.ContextMenu
        Me.NewDefaultFilterMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.NewValuesFilterMenuItem = New System.Windows.Forms.MenuItem
        Me.NewRangeFilterMenuItem = New System.Windows.Forms.MenuItem
        Me.AddRuleTypeButton = New System.Windows.Forms.Button
        Me.CancelRuleTypeButton = New System.Windows.Forms.Button
        Me.ScalarRuleRadioButton = New System.Windows.Forms.RadioButton
        Me.LOVRuleRadioButton = New System.Windows.Forms.RadioButton
        Me.DefaultRuleRadioButton = New System.Windows.Forms.RadioButton
        Me.AddToChildrenCheckBox = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.RuleTypeGroupBox = New System.Windows.Forms.GroupBox
        Me.AddAsSeperateRulesCheckBox = New System.Windows.Forms.CheckBox
        Me.RuleSourceGroupBox = New System.Windows.Forms.GroupBox
        Me.UseTableRadioButton = New System.Windows.Forms.RadioButton
        Me.UseViewRadioButton = New System.Windows.Forms.RadioButton
        Me.RuleAggregatesGroupBox = New System.Windows.Forms.GroupBox
        Me.AggNoneRadioButton = New System.Windows.Forms.RadioButton
        Me.AggCountRadioButton = New System.Windows.Forms.RadioButton
        Me.AggInheritRadioButton = New System.Windows.Forms.RadioButton
        Me.NullRadioButton = New System.Windows.Forms.RadioButton
        Me.NotNullRadioButton = New System.Windows.Forms.RadioButton
        Me.RuleTypeGroupBox.SuspendLayout()
        Me.RuleSourceGroupBox.SuspendLayout()
        Me.RuleAggregatesGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataColumnsListBox
        '
        Me.DataColumnsListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataColumnsListBox.ContextMenu = Me.DataColumnsContextMenu
        Me.DataColumnsListBox.Location = New System.Drawing.Point(8, 34)
        Me.DataColumnsListBox.Name = "DataColumnsListBox"
        Me.DataColumnsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.DataColumnsListBox.Size = New System.Drawing.Size(338, 147)
        Me.DataColumnsListBox.TabIndex = 0
        '
        'DataColumnsContextMenu
        '
        Me.DataColumnsContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.NewDefaultFilterMenuItem, Me.MenuItem1, Me.NewValuesFilterMenuItem, Me.NewRangeFilterMenuItem})
        '
        'NewDefaultFilterMenuItem
        '
        Me.NewDefaultFilterMenuItem.Index = 0
        Me.NewDefaultFilterMenuItem.Text = "Add Default Filter"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'NewValuesFilterMenuItem
        '
        Me.NewValuesFilterMenuItem.Index = 2
        Me.NewValuesFilterMenuItem.Text = "Add Values Filter"
        '
        'NewRangeFilterMenuItem
        '
        Me.NewRangeFilterMenuItem.Index = 3
        Me.NewRangeFilterMenuItem.Text = "Add Range Filter"
        '
        'AddRuleTypeButton
        '
        Me.AddRuleTypeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddRuleTypeButton.Location = New System.Drawing.Point(194, 440)
        Me.AddRuleTypeButton.Name = "AddRuleTypeButton"
        Me.AddRuleTypeButton.Size = New System.Drawing.Size(75, 23)
        Me.AddRuleTypeButton.TabIndex = 8
        Me.AddRuleTypeButton.Text = "Add"
        Me.AddRuleTypeButton.UseVisualStyleBackColor = True
        '
        'CancelRuleTypeButton
        '
        Me.CancelRuleTypeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelRuleTypeButton.Location = New System.Drawing.Point(274, 440)
        Me.CancelRuleTypeButton.Name = "CancelRuleTypeButton"
        Me.CancelRuleTypeButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelRuleTypeButton.TabIndex = 7
        Me.CancelRuleTypeButton.Text = "Cancel"
        Me.CancelRuleTypeButton.UseVisualStyleBackColor = True
        '
        'ScalarRuleRadioButton
        '
        Me.ScalarRuleRadioButton.AutoSize = True
        Me.ScalarRuleRadioButton.Location = New System.Drawing.Point(6, 64)
        Me.ScalarRuleRadioButton.Name = "ScalarRuleRadioButton"
        Me.ScalarRuleRadioButton.Size = New System.Drawing.Size(85, 17)
        Me.ScalarRuleRadioButton.TabIndex = 4
        Me.ScalarRuleRadioButton.Text = "Scalar range"
        Me.ScalarRuleRadioButton.UseVisualStyleBackColor = True
        '
        'LOVRuleRadioButton
        '
        Me.LOVRuleRadioButton.AutoSize = True
        Me.LOVRuleRadioButton.Location = New System.Drawing.Point(6, 42)
        Me.LOVRuleRadioButton.Name = "LOVRuleRadioButton"
        Me.LOVRuleRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.LOVRuleRadioButton.TabIndex = 3
        Me.LOVRuleRadioButton.Text = "List of values"
        Me.LOVRuleRadioButton.UseVisualStyleBackColor = True
        '
        'DefaultRuleRadioButton
        '
        Me.DefaultRuleRadioButton.AutoSize = True
        Me.DefaultRuleRadioButton.Checked = True
        Me.DefaultRuleRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.DefaultRuleRadioButton.Name = "DefaultRuleRadioButton"
        Me.DefaultRuleRadioButton.Size = New System.Drawing.Size(59, 17)
        Me.DefaultRuleRadioButton.TabIndex = 1
        Me.DefaultRuleRadioButton.TabStop = True
        Me.DefaultRuleRadioButton.Text = "Default"
        Me.DefaultRuleRadioButton.UseVisualStyleBackColor = True
        '
        'AddToChildrenCheckBox
        '
        Me.AddToChildrenCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddToChildrenCheckBox.AutoSize = True
        Me.AddToChildrenCheckBox.Checked = True
        Me.AddToChildrenCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AddToChildrenCheckBox.Location = New System.Drawing.Point(237, 14)
        Me.AddToChildrenCheckBox.Name = "AddToChildrenCheckBox"
        Me.AddToChildrenCheckBox.Size = New System.Drawing.Size(109, 17)
        Me.AddToChildrenCheckBox.TabIndex = 11
        Me.AddToChildrenCheckBox.Text = "Add as child rules"
        Me.AddToChildrenCheckBox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(226, 23)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Add new rules or conditions"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RuleTypeGroupBox
        '
        Me.RuleTypeGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RuleTypeGroupBox.Controls.Add(Me.NotNullRadioButton)
        Me.RuleTypeGroupBox.Controls.Add(Me.NullRadioButton)
        Me.RuleTypeGroupBox.Controls.Add(Me.AddAsSeperateRulesCheckBox)
        Me.RuleTypeGroupBox.Controls.Add(Me.DefaultRuleRadioButton)
        Me.RuleTypeGroupBox.Controls.Add(Me.LOVRuleRadioButton)
        Me.RuleTypeGroupBox.Controls.Add(Me.ScalarRuleRadioButton)
        Me.RuleTypeGroupBox.Location = New System.Drawing.Point(8, 187)
        Me.RuleTypeGroupBox.Name = "RuleTypeGroupBox"
        Me.RuleTypeGroupBox.Size = New System.Drawing.Size(338, 137)
        Me.RuleTypeGroupBox.TabIndex = 14
        Me.RuleTypeGroupBox.TabStop = False
        Me.RuleTypeGroupBox.Text = "Add what type of rule?"
        '
        'AddAsSeperateRulesCheckBox
        '
        Me.AddAsSeperateRulesCheckBox.AutoSize = True
        Me.AddAsSeperateRulesCheckBox.Location = New System.Drawing.Point(99, 43)
        Me.AddAsSeperateRulesCheckBox.Name = "AddAsSeperateRulesCheckBox"
        Me.AddAsSeperateRulesCheckBox.Size = New System.Drawing.Size(213, 17)
        Me.AddAsSeperateRulesCheckBox.TabIndex = 12
        Me.AddAsSeperateRulesCheckBox.Text = "Add each value as a separate child rule"
        Me.AddAsSeperateRulesCheckBox.UseVisualStyleBackColor = True
        '
        'RuleSourceGroupBox
        '
        Me.RuleSourceGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RuleSourceGroupBox.Controls.Add(Me.UseTableRadioButton)
        Me.RuleSourceGroupBox.Controls.Add(Me.UseViewRadioButton)
        Me.RuleSourceGroupBox.Location = New System.Drawing.Point(8, 330)
        Me.RuleSourceGroupBox.Name = "RuleSourceGroupBox"
        Me.RuleSourceGroupBox.Size = New System.Drawing.Size(338, 45)
        Me.RuleSourceGroupBox.TabIndex = 15
        Me.RuleSourceGroupBox.TabStop = False
        Me.RuleSourceGroupBox.Text = "How should the values or range be determined?"
        '
        'UseTableRadioButton
        '
        Me.UseTableRadioButton.AutoSize = True
        Me.UseTableRadioButton.Location = New System.Drawing.Point(99, 19)
        Me.UseTableRadioButton.Name = "UseTableRadioButton"
        Me.UseTableRadioButton.Size = New System.Drawing.Size(105, 17)
        Me.UseTableRadioButton.TabIndex = 3
        Me.UseTableRadioButton.Text = "All source values"
        Me.UseTableRadioButton.UseVisualStyleBackColor = True
        '
        'UseViewRadioButton
        '
        Me.UseViewRadioButton.AutoSize = True
        Me.UseViewRadioButton.Checked = True
        Me.UseViewRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.UseViewRadioButton.Name = "UseViewRadioButton"
        Me.UseViewRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.UseViewRadioButton.TabIndex = 2
        Me.UseViewRadioButton.TabStop = True
        Me.UseViewRadioButton.Text = "From parent"
        Me.UseViewRadioButton.UseVisualStyleBackColor = True
        '
        'RuleAggregatesGroupBox
        '
        Me.RuleAggregatesGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RuleAggregatesGroupBox.Controls.Add(Me.AggNoneRadioButton)
        Me.RuleAggregatesGroupBox.Controls.Add(Me.AggCountRadioButton)
        Me.RuleAggregatesGroupBox.Controls.Add(Me.AggInheritRadioButton)
        Me.RuleAggregatesGroupBox.Location = New System.Drawing.Point(8, 381)
        Me.RuleAggregatesGroupBox.Name = "RuleAggregatesGroupBox"
        Me.RuleAggregatesGroupBox.Size = New System.Drawing.Size(338, 52)
        Me.RuleAggregatesGroupBox.TabIndex = 16
        Me.RuleAggregatesGroupBox.TabStop = False
        Me.RuleAggregatesGroupBox.Text = "What aggregates should the new rule(s) have?"
        '
        'AggNoneRadioButton
        '
        Me.AggNoneRadioButton.AutoSize = True
        Me.AggNoneRadioButton.Location = New System.Drawing.Point(186, 19)
        Me.AggNoneRadioButton.Name = "AggNoneRadioButton"
        Me.AggNoneRadioButton.Size = New System.Drawing.Size(51, 17)
        Me.AggNoneRadioButton.TabIndex = 6
        Me.AggNoneRadioButton.Text = "None"
        Me.AggNoneRadioButton.UseVisualStyleBackColor = True
        '
        'AggCountRadioButton
        '
        Me.AggCountRadioButton.AutoSize = True
        Me.AggCountRadioButton.Location = New System.Drawing.Point(99, 19)
        Me.AggCountRadioButton.Name = "AggCountRadioButton"
        Me.AggCountRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.AggCountRadioButton.TabIndex = 5
        Me.AggCountRadioButton.Text = "Count(*)"
        Me.AggCountRadioButton.UseVisualStyleBackColor = True
        '
        'AggInheritRadioButton
        '
        Me.AggInheritRadioButton.AutoSize = True
        Me.AggInheritRadioButton.Checked = True
        Me.AggInheritRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.AggInheritRadioButton.Name = "AggInheritRadioButton"
        Me.AggInheritRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.AggInheritRadioButton.TabIndex = 4
        Me.AggInheritRadioButton.TabStop = True
        Me.AggInheritRadioButton.Text = "Parent's"
        Me.AggInheritRadioButton.UseVisualStyleBackColor = True
        '
        'NullRadioButton
        '
        Me.NullRadioButton.AutoSize = True
        Me.NullRadioButton.Location = New System.Drawing.Point(6, 88)
        Me.NullRadioButton.Name = "NullRadioButton"
        Me.NullRadioButton.Size = New System.Drawing.Size(43, 17)
        Me.NullRadioButton.TabIndex = 13
        Me.NullRadioButton.Text = "Null"
        Me.NullRadioButton.UseVisualStyleBackColor = True
        '
        'NotNullRadioButton
        '
        Me.NotNullRadioButton.AutoSize = True
        Me.NotNullRadioButton.Location = New System.Drawing.Point(6, 111)
        Me.NotNullRadioButton.Name = "NotNullRadioButton"
        Me.NotNullRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.NotNullRadioButton.TabIndex = 14
        Me.NotNullRadioButton.Text = "Not Null"
        Me.NotNullRadioButton.UseVisualStyleBackColor = True
        '
        'RuleTreeNewRuleUserControl
        '
        Me.Controls.Add(Me.RuleAggregatesGroupBox)
        Me.Controls.Add(Me.RuleSourceGroupBox)
        Me.Controls.Add(Me.RuleTypeGroupBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddToChildrenCheckBox)
        Me.Controls.Add(Me.AddRuleTypeButton)
        Me.Controls.Add(Me.CancelRuleTypeButton)
        Me.Controls.Add(Me.DataColumnsListBox)
        Me.Name = "RuleTreeNewRuleUserControl"
        Me.Size = New System.Drawing.Size(353, 469)
        Me.RuleTypeGroupBox.ResumeLayout(False)
        Me.RuleTypeGroupBox.PerformLayout()
        Me.RuleSourceGroupBox.ResumeLayout(False)
        Me.RuleSourceGroupBox.PerformLayout()
        Me.RuleAggregatesGroupBox.ResumeLayout(False)
        Me.RuleAggregatesGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
