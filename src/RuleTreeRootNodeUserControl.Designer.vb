<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeRootNodeUserControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeRootNodeUserControl))
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.SourceObjectButton = New System.Windows.Forms.Button
        Me.SourceObjectDescTextBox = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(35, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(404, 20)
        Me.DescriptionTextBox.TabIndex = 3
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        '
        'Label2
        '
        Me.Label2.Image = My.Resources.Resources.text
        Me.Label2.Location = New System.Drawing.Point(0, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 63
        '
        'SourceObjectButton
        '
        Me.SourceObjectButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SourceObjectButton.Image = My.Resources.Resources.table
        Me.SourceObjectButton.Location = New System.Drawing.Point(-2, 30)
        Me.SourceObjectButton.Name = "SourceObjectButton"
        Me.SourceObjectButton.Size = New System.Drawing.Size(26, 26)
        Me.SourceObjectButton.TabIndex = 66
        Me.ToolTip1.SetToolTip(Me.SourceObjectButton, "Show source")
        Me.SourceObjectButton.UseVisualStyleBackColor = True
        '
        'SourceObjectDescTextBox
        '
        Me.SourceObjectDescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceObjectDescTextBox.Location = New System.Drawing.Point(35, 34)
        Me.SourceObjectDescTextBox.Name = "SourceObjectDescTextBox"
        Me.SourceObjectDescTextBox.ReadOnly = True
        Me.SourceObjectDescTextBox.Size = New System.Drawing.Size(404, 20)
        Me.SourceObjectDescTextBox.TabIndex = 67
        '
        'RuleTreeRootNodeUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SourceObjectDescTextBox)
        Me.Controls.Add(Me.SourceObjectButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Name = "RuleTreeRootNodeUserControl"
        Me.Size = New System.Drawing.Size(442, 148)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SourceObjectButton As System.Windows.Forms.Button
    Friend WithEvents SourceObjectDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
