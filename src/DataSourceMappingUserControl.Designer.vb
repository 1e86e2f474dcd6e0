<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSourceMappingUserControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceMappingUserControl))
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.BrowseTargetButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TargetMetadataTextBox = New System.Windows.Forms.TextBox
        Me.MetaDataObjectsTreeView = New System.Windows.Forms.TreeView
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.MetadataImageLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.FromDescLable = New System.Windows.Forms.Label
        Me.TargetDataSourceComboBox = New System.Windows.Forms.ComboBox
        Me.BrowseSourceButton = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "data_connection.ico")
        Me.ImageList24.Images.SetKeyName(1, "data_into.ico")
        '
        'BrowseTargetButton
        '
        Me.BrowseTargetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseTargetButton.Location = New System.Drawing.Point(496, 40)
        Me.BrowseTargetButton.Name = "BrowseTargetButton"
        Me.BrowseTargetButton.Size = New System.Drawing.Size(56, 20)
        Me.BrowseTargetButton.TabIndex = 9
        Me.BrowseTargetButton.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BrowseTargetButton, "Show Target")
        Me.BrowseTargetButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.ImageIndex = 1
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(0, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.ImageIndex = 0
        Me.Label1.ImageList = Me.ImageList24
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 5
        '
        'TargetMetadataTextBox
        '
        Me.TargetMetadataTextBox.AllowDrop = True
        Me.TargetMetadataTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetMetadataTextBox.Location = New System.Drawing.Point(32, 288)
        Me.TargetMetadataTextBox.Name = "TargetMetadataTextBox"
        Me.TargetMetadataTextBox.Size = New System.Drawing.Size(520, 20)
        Me.TargetMetadataTextBox.TabIndex = 11
        '
        'MetaDataObjectsTreeView
        '
        Me.MetaDataObjectsTreeView.AllowDrop = True
        Me.MetaDataObjectsTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetaDataObjectsTreeView.HideSelection = False
        Me.MetaDataObjectsTreeView.ImageIndex = 0
        Me.MetaDataObjectsTreeView.ImageList = Me.ImageList16
        Me.MetaDataObjectsTreeView.Location = New System.Drawing.Point(8, 96)
        Me.MetaDataObjectsTreeView.Name = "MetaDataObjectsTreeView"
        Me.MetaDataObjectsTreeView.SelectedImageIndex = 0
        Me.MetaDataObjectsTreeView.Size = New System.Drawing.Size(544, 184)
        Me.MetaDataObjectsTreeView.TabIndex = 10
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
        'MetadataImageLabel
        '
        Me.MetadataImageLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MetadataImageLabel.ImageIndex = 0
        Me.MetadataImageLabel.ImageList = Me.ImageList16
        Me.MetadataImageLabel.Location = New System.Drawing.Point(8, 288)
        Me.MetadataImageLabel.Name = "MetadataImageLabel"
        Me.MetadataImageLabel.Size = New System.Drawing.Size(16, 16)
        Me.MetadataImageLabel.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(472, 23)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Drag a schema element onto the tree to change the mapping"
        '
        'FromDescLable
        '
        Me.FromDescLable.Location = New System.Drawing.Point(32, 8)
        Me.FromDescLable.Name = "FromDescLable"
        Me.FromDescLable.Size = New System.Drawing.Size(456, 23)
        Me.FromDescLable.TabIndex = 15
        Me.FromDescLable.Text = "(None)"
        Me.FromDescLable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TargetDataSourceComboBox
        '
        Me.TargetDataSourceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetDataSourceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetDataSourceComboBox.FormattingEnabled = True
        Me.TargetDataSourceComboBox.Location = New System.Drawing.Point(32, 40)
        Me.TargetDataSourceComboBox.Name = "TargetDataSourceComboBox"
        Me.TargetDataSourceComboBox.Size = New System.Drawing.Size(448, 21)
        Me.TargetDataSourceComboBox.TabIndex = 16
        '
        'BrowseSourceButton
        '
        Me.BrowseSourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseSourceButton.Location = New System.Drawing.Point(496, 8)
        Me.BrowseSourceButton.Name = "BrowseSourceButton"
        Me.BrowseSourceButton.Size = New System.Drawing.Size(56, 20)
        Me.BrowseSourceButton.TabIndex = 17
        Me.BrowseSourceButton.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BrowseSourceButton, "Show Source")
        Me.BrowseSourceButton.UseVisualStyleBackColor = True
        '
        'DataSourceMappingUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BrowseSourceButton)
        Me.Controls.Add(Me.TargetDataSourceComboBox)
        Me.Controls.Add(Me.FromDescLable)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MetadataImageLabel)
        Me.Controls.Add(Me.TargetMetadataTextBox)
        Me.Controls.Add(Me.MetaDataObjectsTreeView)
        Me.Controls.Add(Me.BrowseTargetButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "DataSourceMappingUserControl"
        Me.Size = New System.Drawing.Size(557, 319)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents BrowseTargetButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TargetMetadataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MetaDataObjectsTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents MetadataImageLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FromDescLable As System.Windows.Forms.Label
    Friend WithEvents TargetDataSourceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseSourceButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
