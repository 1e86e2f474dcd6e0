Partial Class TriStateMessageBox
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents DefaultButton As System.Windows.Forms.Button
	Friend WithEvents OptionButton As System.Windows.Forms.Button
	Friend WithEvents Label As System.Windows.Forms.Label
	Friend WithEvents FormCancelButton As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.DefaultButton = New System.Windows.Forms.Button
		Me.OptionButton = New System.Windows.Forms.Button
		Me.FormCancelButton = New System.Windows.Forms.Button
		Me.Label = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'DefaultButton
		'
		Me.DefaultButton.Location = New System.Drawing.Point(16, 88)
		Me.DefaultButton.Name = "DefaultButton"
		Me.DefaultButton.Size = New System.Drawing.Size(88, 23)
		Me.DefaultButton.TabIndex = 0
		Me.DefaultButton.Text = "DefaultButton"
		'
		'OptionButton
		'
		Me.OptionButton.Location = New System.Drawing.Point(112, 88)
		Me.OptionButton.Name = "OptionButton"
		Me.OptionButton.Size = New System.Drawing.Size(88, 23)
		Me.OptionButton.TabIndex = 1
		Me.OptionButton.Text = "OptionButton"
		'
		'FormCancelButton
		'
		Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.FormCancelButton.Location = New System.Drawing.Point(272, 88)
		Me.FormCancelButton.Name = "FormCancelButton"
		Me.FormCancelButton.TabIndex = 2
		Me.FormCancelButton.Text = "&Cancel"
		'
		'Label
		'
		Me.Label.Location = New System.Drawing.Point(24, 24)
		Me.Label.Name = "Label"
		Me.Label.Size = New System.Drawing.Size(312, 40)
		Me.Label.TabIndex = 3
		Me.Label.Text = "Label1"
		'
		'TriStateMessageBox
		'
		Me.AcceptButton = Me.DefaultButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(360, 125)
		Me.Controls.Add(Me.Label)
		Me.Controls.Add(Me.FormCancelButton)
		Me.Controls.Add(Me.OptionButton)
		Me.Controls.Add(Me.DefaultButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "TriStateMessageBox"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.Text = "TriStateMessageBox"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

End Class
