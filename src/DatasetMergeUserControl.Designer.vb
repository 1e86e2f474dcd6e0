Partial Class DatasetMergeUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ColumnsContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddColumnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DataTableTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ColumnsGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents DataTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TablesContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddNewColumnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents AddCommonColumnsLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddNewColumnLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GenerateButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DeleteColumnLabel As System.Windows.Forms.Label
    Friend WithEvents AddExecuteDateCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatasetMergeUserControl))
        Me.ColumnsContextMenu = New System.Windows.Forms.ContextMenu
        Me.AddColumnMenuItem = New System.Windows.Forms.MenuItem
        Me.ColumnsGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.DataTableTreeView = New System.Windows.Forms.TreeView
        Me.TablesContextMenu = New System.Windows.Forms.ContextMenu
        Me.AddNewColumnMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnNameTextBox = New System.Windows.Forms.TextBox
        Me.DataTypeComboBox = New System.Windows.Forms.ComboBox
        Me.AddCommonColumnsLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.AddNewColumnLinkLabel = New System.Windows.Forms.LinkLabel
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GenerateButton = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.AddExecuteDateCheckBox = New System.Windows.Forms.CheckBox
        Me.DeleteColumnLabel = New System.Windows.Forms.Label
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ColumnsContextMenu
        '
        Me.ColumnsContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddColumnMenuItem})
        '
        'AddColumnMenuItem
        '
        Me.AddColumnMenuItem.Index = 0
        Me.AddColumnMenuItem.Text = "Add"
        '
        'ColumnsGrid
        '
        Me.ColumnsGrid.AllowColSelect = False
        Me.ColumnsGrid.AllowDrop = True
        Me.ColumnsGrid.AllowSort = False
        Me.ColumnsGrid.AllowUpdate = False
        Me.ColumnsGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ColumnsGrid.ContextMenu = Me.ColumnsContextMenu
        Me.ColumnsGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.ColumnsGrid.Images.Add(CType(resources.GetObject("ColumnsGrid.Images"), System.Drawing.Image))
        Me.ColumnsGrid.Location = New System.Drawing.Point(272, 32)
        Me.ColumnsGrid.Name = "ColumnsGrid"
        Me.ColumnsGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.ColumnsGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.ColumnsGrid.PreviewInfo.ZoomFactor = 75
        Me.ColumnsGrid.PrintInfo.PageSettings = CType(resources.GetObject("ColumnsGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.ColumnsGrid.Size = New System.Drawing.Size(440, 224)
        Me.ColumnsGrid.TabIndex = 3
        Me.ColumnsGrid.Text = "C1TrueDBGrid1"
        Me.ColumnsGrid.PropBag = resources.GetString("ColumnsGrid.PropBag")
        '
        'DataTableTreeView
        '
        Me.DataTableTreeView.ContextMenu = Me.TablesContextMenu
        Me.DataTableTreeView.FullRowSelect = True
        Me.DataTableTreeView.HideSelection = False
        Me.DataTableTreeView.ImageIndex = 0
        Me.DataTableTreeView.ImageList = Me.ImageList16
        Me.DataTableTreeView.Location = New System.Drawing.Point(8, 32)
        Me.DataTableTreeView.Name = "DataTableTreeView"
        Me.DataTableTreeView.SelectedImageIndex = 0
        Me.DataTableTreeView.Size = New System.Drawing.Size(256, 224)
        Me.DataTableTreeView.TabIndex = 8
        '
        'TablesContextMenu
        '
        Me.TablesContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddNewColumnMenuItem})
        '
        'AddNewColumnMenuItem
        '
        Me.AddNewColumnMenuItem.Index = 0
        Me.AddNewColumnMenuItem.Text = "Add"
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "")
        '
        'ColumnNameTextBox
        '
        Me.ColumnNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnNameTextBox.Location = New System.Drawing.Point(382, 264)
        Me.ColumnNameTextBox.Name = "ColumnNameTextBox"
        Me.ColumnNameTextBox.Size = New System.Drawing.Size(177, 20)
        Me.ColumnNameTextBox.TabIndex = 9
        '
        'DataTypeComboBox
        '
        Me.DataTypeComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataTypeComboBox.DisplayMember = "Name"
        Me.DataTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataTypeComboBox.Location = New System.Drawing.Point(565, 264)
        Me.DataTypeComboBox.Name = "DataTypeComboBox"
        Me.DataTypeComboBox.Size = New System.Drawing.Size(117, 21)
        Me.DataTypeComboBox.TabIndex = 10
        '
        'AddCommonColumnsLinkLabel
        '
        Me.AddCommonColumnsLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddCommonColumnsLinkLabel.Location = New System.Drawing.Point(8, 264)
        Me.AddCommonColumnsLinkLabel.Name = "AddCommonColumnsLinkLabel"
        Me.AddCommonColumnsLinkLabel.Size = New System.Drawing.Size(136, 23)
        Me.AddCommonColumnsLinkLabel.TabIndex = 12
        Me.AddCommonColumnsLinkLabel.TabStop = True
        Me.AddCommonColumnsLinkLabel.Text = "Add Common Columns"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(296, 264)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 23)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Column Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddNewColumnLinkLabel
        '
        Me.AddNewColumnLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddNewColumnLinkLabel.Location = New System.Drawing.Point(8, 280)
        Me.AddNewColumnLinkLabel.Name = "AddNewColumnLinkLabel"
        Me.AddNewColumnLinkLabel.Size = New System.Drawing.Size(136, 23)
        Me.AddNewColumnLinkLabel.TabIndex = 14
        Me.AddNewColumnLinkLabel.TabStop = True
        Me.AddNewColumnLinkLabel.Text = "Add New Column"
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        Me.ImageList24.Images.SetKeyName(3, "delete2.ico")
        '
        'Label2
        '
        Me.Label2.ImageIndex = 0
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(272, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 15
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(344, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(368, 20)
        Me.DescriptionTextBox.TabIndex = 63
        Me.DescriptionTextBox.Text = "New Merge Set"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 65
        Me.Label3.Text = "Source Columns"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(296, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 23)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Output"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.ImageIndex = 1
        Me.Label5.ImageList = Me.ImageList24
        Me.Label5.Location = New System.Drawing.Point(272, 264)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 67
        '
        'GenerateButton
        '
        Me.GenerateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GenerateButton.Location = New System.Drawing.Point(640, 304)
        Me.GenerateButton.Name = "GenerateButton"
        Me.GenerateButton.Size = New System.Drawing.Size(75, 23)
        Me.GenerateButton.TabIndex = 68
        Me.GenerateButton.Text = "Generate"
        '
        'Label6
        '
        Me.Label6.ImageIndex = 2
        Me.Label6.ImageList = Me.ImageList24
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 24)
        Me.Label6.TabIndex = 69
        '
        'AddExecuteDateCheckBox
        '
        Me.AddExecuteDateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddExecuteDateCheckBox.Location = New System.Drawing.Point(8, 304)
        Me.AddExecuteDateCheckBox.Name = "AddExecuteDateCheckBox"
        Me.AddExecuteDateCheckBox.Size = New System.Drawing.Size(144, 24)
        Me.AddExecuteDateCheckBox.TabIndex = 70
        Me.AddExecuteDateCheckBox.Text = "Include Execute Date"
        '
        'DeleteColumnLabel
        '
        Me.DeleteColumnLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteColumnLabel.ImageIndex = 3
        Me.DeleteColumnLabel.ImageList = Me.ImageList24
        Me.DeleteColumnLabel.Location = New System.Drawing.Point(688, 264)
        Me.DeleteColumnLabel.Name = "DeleteColumnLabel"
        Me.DeleteColumnLabel.Size = New System.Drawing.Size(24, 24)
        Me.DeleteColumnLabel.TabIndex = 71
        '
        'DatasetMergeUserControl
        '
        Me.Controls.Add(Me.DeleteColumnLabel)
        Me.Controls.Add(Me.AddExecuteDateCheckBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GenerateButton)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddNewColumnLinkLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AddCommonColumnsLinkLabel)
        Me.Controls.Add(Me.DataTypeComboBox)
        Me.Controls.Add(Me.ColumnNameTextBox)
        Me.Controls.Add(Me.DataTableTreeView)
        Me.Controls.Add(Me.ColumnsGrid)
        Me.Name = "DatasetMergeUserControl"
        Me.Size = New System.Drawing.Size(720, 336)
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
