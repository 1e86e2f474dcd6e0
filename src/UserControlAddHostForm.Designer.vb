<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlAddHostForm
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
		Me.components = New System.ComponentModel.Container
		Me.UCPanel = New System.Windows.Forms.Panel
		Me.AddButton = New System.Windows.Forms.Button
		Me.DescLabel = New System.Windows.Forms.Label
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'UCPanel
		'
		Me.UCPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.UCPanel.Location = New System.Drawing.Point(0, 32)
		Me.UCPanel.Name = "UCPanel"
		Me.UCPanel.Size = New System.Drawing.Size(464, 232)
		Me.UCPanel.TabIndex = 0
		'
		'AddButton
		'
		Me.AddButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.AddButton.Image = My.Resources.Resources.add2
		Me.AddButton.Location = New System.Drawing.Point(0, 0)
		Me.AddButton.Name = "AddButton"
		Me.AddButton.Size = New System.Drawing.Size(32, 32)
		Me.AddButton.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.AddButton, "Add")
		Me.AddButton.UseVisualStyleBackColor = True
		'
		'DescLabel
		'
		Me.DescLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.DescLabel.Location = New System.Drawing.Point(40, 0)
		Me.DescLabel.Name = "DescLabel"
		Me.DescLabel.Size = New System.Drawing.Size(424, 32)
		Me.DescLabel.TabIndex = 4
		Me.DescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'UserControlAddHostForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(467, 265)
		Me.Controls.Add(Me.DescLabel)
		Me.Controls.Add(Me.AddButton)
		Me.Controls.Add(Me.UCPanel)
		Me.Name = "UserControlAddHostForm"
		Me.Text = "UserControlAddForm"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents AddButton As System.Windows.Forms.Button
	Friend WithEvents DescLabel As System.Windows.Forms.Label
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents UCPanel As System.Windows.Forms.Panel
End Class
