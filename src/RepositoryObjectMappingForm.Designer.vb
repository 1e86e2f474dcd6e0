<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryObjectMappingForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositoryObjectMappingForm))
        Me.MappingTabControl = New System.Windows.Forms.TabControl()
        Me.DependenciesTabPage = New System.Windows.Forms.TabPage()
        Me.DependenciesTreeView = New System.Windows.Forms.TreeView()
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ExecuteButton = New System.Windows.Forms.Button()
        Me.FormCancelButton = New System.Windows.Forms.Button()
        Me.MappingTabControl.SuspendLayout()
        Me.DependenciesTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MappingTabControl
        '
        Me.MappingTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingTabControl.Controls.Add(Me.DependenciesTabPage)
        Me.MappingTabControl.Location = New System.Drawing.Point(0, 0)
        Me.MappingTabControl.Name = "MappingTabControl"
        Me.MappingTabControl.SelectedIndex = 0
        Me.MappingTabControl.Size = New System.Drawing.Size(552, 316)
        Me.MappingTabControl.TabIndex = 0
        '
        'DependenciesTabPage
        '
        Me.DependenciesTabPage.Controls.Add(Me.DependenciesTreeView)
        Me.DependenciesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DependenciesTabPage.Name = "DependenciesTabPage"
        Me.DependenciesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DependenciesTabPage.Size = New System.Drawing.Size(544, 290)
        Me.DependenciesTabPage.TabIndex = 3
        Me.DependenciesTabPage.Text = "Dependencies"
        Me.DependenciesTabPage.UseVisualStyleBackColor = True
        '
        'DependenciesTreeView
        '
        Me.DependenciesTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DependenciesTreeView.FullRowSelect = True
        Me.DependenciesTreeView.HideSelection = False
        Me.DependenciesTreeView.ImageIndex = 0
        Me.DependenciesTreeView.ImageList = Me.ImageList16
        Me.DependenciesTreeView.LabelEdit = True
        Me.DependenciesTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DependenciesTreeView.Name = "DependenciesTreeView"
        Me.DependenciesTreeView.SelectedImageIndex = 0
        Me.DependenciesTreeView.Size = New System.Drawing.Size(536, 284)
        Me.DependenciesTreeView.TabIndex = 0
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "")
        Me.ImageList16.Images.SetKeyName(2, "")
        Me.ImageList16.Images.SetKeyName(3, "")
        Me.ImageList16.Images.SetKeyName(4, "")
        Me.ImageList16.Images.SetKeyName(5, "")
        '
        'ExecuteButton
        '
        Me.ExecuteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExecuteButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExecuteButton.Location = New System.Drawing.Point(392, 324)
        Me.ExecuteButton.Name = "ExecuteButton"
        Me.ExecuteButton.Size = New System.Drawing.Size(75, 23)
        Me.ExecuteButton.TabIndex = 1
        Me.ExecuteButton.Text = "Execute All"
        Me.ExecuteButton.UseVisualStyleBackColor = True
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(472, 324)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 2
        Me.FormCancelButton.Text = "Close"
        Me.FormCancelButton.UseVisualStyleBackColor = True
        '
        'RepositoryObjectMappingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.FormCancelButton
        Me.ClientSize = New System.Drawing.Size(552, 354)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.ExecuteButton)
        Me.Controls.Add(Me.MappingTabControl)
        Me.Name = "RepositoryObjectMappingForm"
        Me.Text = "Map and Re-execute"
        Me.MappingTabControl.ResumeLayout(False)
        Me.DependenciesTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MappingTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ExecuteButton As System.Windows.Forms.Button
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents DependenciesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DependenciesTreeView As System.Windows.Forms.TreeView
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
End Class
