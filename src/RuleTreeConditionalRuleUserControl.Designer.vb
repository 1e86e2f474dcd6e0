<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeConditionalRuleUserControl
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeConditionalRuleUserControl))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.ConditionsTabControl = New System.Windows.Forms.TabControl()
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.AddLabel = New System.Windows.Forms.Label()
        Me.ClassificationTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Description"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(72, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(368, 20)
        Me.DescriptionTextBox.TabIndex = 1
        '
        'ConditionsTabControl
        '
        Me.ConditionsTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConditionsTabControl.Location = New System.Drawing.Point(0, 64)
        Me.ConditionsTabControl.Name = "ConditionsTabControl"
        Me.ConditionsTabControl.SelectedIndex = 0
        Me.ConditionsTabControl.Size = New System.Drawing.Size(464, 185)
        Me.ConditionsTabControl.TabIndex = 2
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "add2.ico")
        '
        'AddLabel
        '
        Me.AddLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddLabel.ImageIndex = 0
        Me.AddLabel.ImageList = Me.ImageList24
        Me.AddLabel.Location = New System.Drawing.Point(440, 8)
        Me.AddLabel.Name = "AddLabel"
        Me.AddLabel.Size = New System.Drawing.Size(24, 24)
        Me.AddLabel.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.AddLabel, "Add Condition")
        '
        'ClassificationTextBox
        '
        Me.ClassificationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClassificationTextBox.Location = New System.Drawing.Point(72, 32)
        Me.ClassificationTextBox.Name = "ClassificationTextBox"
        Me.ClassificationTextBox.Size = New System.Drawing.Size(368, 20)
        Me.ClassificationTextBox.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Classification"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RuleTreeConditionalRuleUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ConditionsTabControl)
        Me.Controls.Add(Me.ClassificationTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.AddLabel)
        Me.Controls.Add(Me.Label1)
        Me.Name = "RuleTreeConditionalRuleUserControl"
        Me.Size = New System.Drawing.Size(464, 249)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConditionsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents AddLabel As System.Windows.Forms.Label
    Friend WithEvents ClassificationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
