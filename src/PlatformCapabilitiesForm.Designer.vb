<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Class PlatformCapabilitiesForm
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlatformCapabilitiesForm))
		Me.RestrictionsGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.FormCancelButton = New System.Windows.Forms.Button()
		Me.FormOKButton = New System.Windows.Forms.Button()
		CType(Me.RestrictionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'RestrictionsGrid
		'
		Me.RestrictionsGrid.AllowAddNew = True
		Me.RestrictionsGrid.AllowDelete = True
		Me.RestrictionsGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.RestrictionsGrid.GroupByCaption = "Drag a column header here to group by that column"
		Me.RestrictionsGrid.Images.Add(CType(resources.GetObject("RestrictionsGrid.Images"), System.Drawing.Image))
		Me.RestrictionsGrid.Location = New System.Drawing.Point(1, 3)
		Me.RestrictionsGrid.Name = "RestrictionsGrid"
		Me.RestrictionsGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.RestrictionsGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.RestrictionsGrid.PreviewInfo.ZoomFactor = 75
		Me.RestrictionsGrid.PrintInfo.PageSettings = CType(resources.GetObject("C1TrueDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.RestrictionsGrid.Size = New System.Drawing.Size(508, 264)
		Me.RestrictionsGrid.TabIndex = 0
		Me.RestrictionsGrid.Text = "C1TrueDBGrid1"
		Me.RestrictionsGrid.PropBag = resources.GetString("RestrictionsGrid.PropBag")
		'
		'FormCancelButton
		'
		Me.FormCancelButton.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.FormCancelButton.Location = New System.Drawing.Point(432, 273)
		Me.FormCancelButton.Name = "FormCancelButton"
		Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
		Me.FormCancelButton.TabIndex = 1
		Me.FormCancelButton.Text = "Cancel"
		Me.FormCancelButton.UseVisualStyleBackColor = True
		'
		'FormOKButton
		'
		Me.FormOKButton.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.FormOKButton.Location = New System.Drawing.Point(351, 273)
		Me.FormOKButton.Name = "FormOKButton"
		Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
		Me.FormOKButton.TabIndex = 2
		Me.FormOKButton.Text = "OK"
		Me.FormOKButton.UseVisualStyleBackColor = True
		'
		'PlatformCapabilitiesForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(509, 298)
		Me.Controls.Add(Me.FormOKButton)
		Me.Controls.Add(Me.FormCancelButton)
		Me.Controls.Add(Me.RestrictionsGrid)
		Me.Name = "PlatformCapabilitiesForm"
		Me.Text = "Platform configuration"
		CType(Me.RestrictionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents RestrictionsGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button

End Class
