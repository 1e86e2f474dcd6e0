Partial Class UserControlHostOKCancelForm
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	Friend WithEvents HostPanel As System.Windows.Forms.Panel
	Public WithEvents FormCancelButton As System.Windows.Forms.Button
	Public WithEvents FormOKButton As System.Windows.Forms.Button

	'Required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlHostOKCancelForm))
		Me.HostPanel = New System.Windows.Forms.Panel
		Me.FormCancelButton = New System.Windows.Forms.Button
		Me.FormOKButton = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'HostPanel
		'
		Me.HostPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.HostPanel.Location = New System.Drawing.Point(0, 0)
		Me.HostPanel.Name = "HostPanel"
		Me.HostPanel.Size = New System.Drawing.Size(416, 248)
		Me.HostPanel.TabIndex = 0
		'
		'FormCancelButton
		'
		Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.FormCancelButton.Location = New System.Drawing.Point(336, 256)
		Me.FormCancelButton.Name = "FormCancelButton"
		Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
		Me.FormCancelButton.TabIndex = 7
		Me.FormCancelButton.Text = "Cancel"
		'
		'FormOKButton
		'
		Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FormOKButton.Enabled = False
		Me.FormOKButton.Location = New System.Drawing.Point(256, 256)
		Me.FormOKButton.Name = "FormOKButton"
		Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
		Me.FormOKButton.TabIndex = 6
		Me.FormOKButton.Text = "OK"
		'
		'UserControlHostOKCancelForm
		'
		Me.AcceptButton = Me.FormOKButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.FormCancelButton
		Me.ClientSize = New System.Drawing.Size(416, 285)
		Me.Controls.Add(Me.FormCancelButton)
		Me.Controls.Add(Me.FormOKButton)
		Me.Controls.Add(Me.HostPanel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "UserControlHostOKCancelForm"
		Me.Text = "UserControlHostForm"
		Me.ResumeLayout(False)

	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

End Class
