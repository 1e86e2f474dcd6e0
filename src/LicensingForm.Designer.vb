<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicensingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicensingForm))
        Me.KeyTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.LicenseRichTextBox = New System.Windows.Forms.RichTextBox
        Me.AgreeRadioButton = New System.Windows.Forms.RadioButton
        Me.DontAgreeRadioButton = New System.Windows.Forms.RadioButton
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.SupportLinkLabel = New System.Windows.Forms.LinkLabel
        Me.GetLicenseLinkLabel = New System.Windows.Forms.LinkLabel
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KeyTextBox
        '
        Me.KeyTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KeyTextBox.BackColor = System.Drawing.Color.LightGray
        Me.KeyTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.KeyTextBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyTextBox.Location = New System.Drawing.Point(67, 569)
        Me.KeyTextBox.Name = "KeyTextBox"
        Me.KeyTextBox.Size = New System.Drawing.Size(400, 20)
        Me.KeyTextBox.TabIndex = 15
        Me.KeyTextBox.Text = "XXXXX-YYYYY-ZZZZZ-11111-22222"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(0, 572)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 20)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "License key"
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.BackColor = System.Drawing.Color.LightGray
        Me.FormOKButton.Location = New System.Drawing.Point(473, 569)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 17
        Me.FormOKButton.Text = "OK"
        Me.FormOKButton.UseVisualStyleBackColor = False
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.BackColor = System.Drawing.Color.LightGray
        Me.FormCancelButton.Location = New System.Drawing.Point(554, 569)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 18
        Me.FormCancelButton.Text = "Cancel"
        Me.FormCancelButton.UseVisualStyleBackColor = False
        '
        'LicenseRichTextBox
        '
        Me.LicenseRichTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LicenseRichTextBox.BackColor = System.Drawing.Color.White
        Me.LicenseRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseRichTextBox.Location = New System.Drawing.Point(12, 130)
        Me.LicenseRichTextBox.Name = "LicenseRichTextBox"
        Me.LicenseRichTextBox.ReadOnly = True
        Me.LicenseRichTextBox.Size = New System.Drawing.Size(608, 397)
        Me.LicenseRichTextBox.TabIndex = 20
        Me.LicenseRichTextBox.Text = ""
        '
        'AgreeRadioButton
        '
        Me.AgreeRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AgreeRadioButton.AutoSize = True
        Me.AgreeRadioButton.Location = New System.Drawing.Point(67, 546)
        Me.AgreeRadioButton.Name = "AgreeRadioButton"
        Me.AgreeRadioButton.Size = New System.Drawing.Size(59, 17)
        Me.AgreeRadioButton.TabIndex = 21
        Me.AgreeRadioButton.Text = "I Agree"
        Me.AgreeRadioButton.UseVisualStyleBackColor = True
        '
        'DontAgreeRadioButton
        '
        Me.DontAgreeRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DontAgreeRadioButton.AutoSize = True
        Me.DontAgreeRadioButton.Checked = True
        Me.DontAgreeRadioButton.Location = New System.Drawing.Point(132, 546)
        Me.DontAgreeRadioButton.Name = "DontAgreeRadioButton"
        Me.DontAgreeRadioButton.Size = New System.Drawing.Size(91, 17)
        Me.DontAgreeRadioButton.TabIndex = 22
        Me.DontAgreeRadioButton.TabStop = True
        Me.DontAgreeRadioButton.Text = "I do not agree"
        Me.DontAgreeRadioButton.UseVisualStyleBackColor = True
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(163, -2)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(242, 126)
        Me.LogoPictureBox.TabIndex = 23
        Me.LogoPictureBox.TabStop = False
        '
        'SupportLinkLabel
        '
        Me.SupportLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SupportLinkLabel.AutoSize = True
        Me.SupportLinkLabel.Location = New System.Drawing.Point(64, 593)
        Me.SupportLinkLabel.Name = "SupportLinkLabel"
        Me.SupportLinkLabel.Size = New System.Drawing.Size(97, 13)
        Me.SupportLinkLabel.TabIndex = 24
        Me.SupportLinkLabel.TabStop = True
        Me.SupportLinkLabel.Text = "Installation Support"
        '
        'GetLicenseLinkLabel
        '
        Me.GetLicenseLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GetLicenseLinkLabel.AutoSize = True
        Me.GetLicenseLinkLabel.Location = New System.Drawing.Point(167, 593)
        Me.GetLicenseLinkLabel.Name = "GetLicenseLinkLabel"
        Me.GetLicenseLinkLabel.Size = New System.Drawing.Size(64, 13)
        Me.GetLicenseLinkLabel.TabIndex = 25
        Me.GetLicenseLinkLabel.TabStop = True
        Me.GetLicenseLinkLabel.Text = "Get License"
        '
        'LicensingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(632, 613)
        Me.Controls.Add(Me.GetLicenseLinkLabel)
        Me.Controls.Add(Me.SupportLinkLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.DontAgreeRadioButton)
        Me.Controls.Add(Me.AgreeRadioButton)
        Me.Controls.Add(Me.LicenseRichTextBox)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.KeyTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicensingForm"
        Me.Text = "Activation Required"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents KeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents LicenseRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents AgreeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DontAgreeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SupportLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents GetLicenseLinkLabel As System.Windows.Forms.LinkLabel
End Class
