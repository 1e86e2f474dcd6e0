<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommunityKeyRequestForm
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.EmailTextBox = New System.Windows.Forms.TextBox
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(-1, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(388, 43)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "You must provide a valid email address to recieve your license key for the Commun" & _
            "ity Edition, it will be sent shortly."
        '
        'EmailTextBox
        '
        Me.EmailTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailTextBox.Location = New System.Drawing.Point(2, 55)
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(385, 20)
        Me.EmailTextBox.TabIndex = 1
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(312, 81)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 7
        Me.FormCancelButton.Text = "Cancel"
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.Location = New System.Drawing.Point(231, 81)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 6
        Me.FormOKButton.Text = "OK"
        '
        'CommunityKeyRequestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(388, 105)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CommunityKeyRequestForm"
        Me.Text = "Community Edition registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
End Class
