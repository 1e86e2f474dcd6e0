<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeRuleUserControl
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
		Me.DescriptionTextBox = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.ClassificationTextBox = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'DescriptionTextBox
		'
		Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.DescriptionTextBox.Location = New System.Drawing.Point(72, 8)
		Me.DescriptionTextBox.Name = "DescriptionTextBox"
		Me.DescriptionTextBox.Size = New System.Drawing.Size(312, 20)
		Me.DescriptionTextBox.TabIndex = 3
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(0, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(72, 23)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Description"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ClassificationTextBox
		'
		Me.ClassificationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ClassificationTextBox.Location = New System.Drawing.Point(72, 34)
		Me.ClassificationTextBox.Name = "ClassificationTextBox"
		Me.ClassificationTextBox.Size = New System.Drawing.Size(312, 20)
		Me.ClassificationTextBox.TabIndex = 8
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(0, 34)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(72, 23)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Classification"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'RuleTreeRuleUserControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.ClassificationTextBox)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.DescriptionTextBox)
		Me.Controls.Add(Me.Label1)
		Me.Name = "RuleTreeRuleUserControl"
		Me.Size = New System.Drawing.Size(392, 212)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ClassificationTextBox As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
