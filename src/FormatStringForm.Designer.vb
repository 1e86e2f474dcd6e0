<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatStringForm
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
        Me.FormatStringTextBox = New System.Windows.Forms.TextBox
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ExamplesRichTextBox = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'FormatStringTextBox
        '
        Me.FormatStringTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormatStringTextBox.Location = New System.Drawing.Point(0, 2)
        Me.FormatStringTextBox.Name = "FormatStringTextBox"
        Me.FormatStringTextBox.Size = New System.Drawing.Size(302, 20)
        Me.FormatStringTextBox.TabIndex = 0
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.Location = New System.Drawing.Point(227, 177)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 7
        Me.FormCancelButton.Text = "Cancel"
        Me.FormCancelButton.UseVisualStyleBackColor = True
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.Location = New System.Drawing.Point(146, 177)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FormOKButton.TabIndex = 6
        Me.FormOKButton.Text = "OK"
        Me.FormOKButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(-3, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 23)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Examples"
        '
        'ExamplesRichTextBox
        '
        Me.ExamplesRichTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExamplesRichTextBox.Location = New System.Drawing.Point(0, 42)
        Me.ExamplesRichTextBox.Name = "ExamplesRichTextBox"
        Me.ExamplesRichTextBox.ReadOnly = True
        Me.ExamplesRichTextBox.Size = New System.Drawing.Size(302, 129)
        Me.ExamplesRichTextBox.TabIndex = 9
        Me.ExamplesRichTextBox.Text = ""
        '
        'FormatStringForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 201)
        Me.Controls.Add(Me.ExamplesRichTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.FormatStringTextBox)
        Me.Name = "DataAggregateFormatStringForm"
        Me.Text = "Format string for"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FormatStringTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExamplesRichTextBox As System.Windows.Forms.RichTextBox
End Class
