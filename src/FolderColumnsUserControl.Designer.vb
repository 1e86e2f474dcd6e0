Partial Class FolderColumnsUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LeftListView As System.Windows.Forms.ListView
    Friend WithEvents RightListView As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SelectedColumnsContextMenu As System.Windows.Forms.ContextMenu
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents UseDefaultCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderColumnsUserControl))
        Me.LeftListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.RightListView = New System.Windows.Forms.ListView
        Me.SelectedColumnsContextMenu = New System.Windows.Forms.ContextMenu
        Me.DeleteMenuItem = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.UseDefaultCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'LeftListView
        '
        Me.LeftListView.AllowDrop = True
        Me.LeftListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LeftListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LeftListView.Location = New System.Drawing.Point(8, 32)
        Me.LeftListView.Name = "LeftListView"
        Me.LeftListView.Size = New System.Drawing.Size(216, 312)
        Me.LeftListView.SmallImageList = Me.ImageList16
        Me.LeftListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LeftListView.TabIndex = 6
        Me.LeftListView.UseCompatibleStateImageBehavior = False
        Me.LeftListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Column"
        Me.ColumnHeader1.Width = 200
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        '
        'RightListView
        '
        Me.RightListView.AllowDrop = True
        Me.RightListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RightListView.ContextMenu = Me.SelectedColumnsContextMenu
        Me.RightListView.Location = New System.Drawing.Point(232, 32)
        Me.RightListView.Name = "RightListView"
        Me.RightListView.Size = New System.Drawing.Size(232, 312)
        Me.RightListView.SmallImageList = Me.ImageList16
        Me.RightListView.TabIndex = 7
        Me.RightListView.UseCompatibleStateImageBehavior = False
        Me.RightListView.View = System.Windows.Forms.View.Details
        '
        'SelectedColumnsContextMenu
        '
        Me.SelectedColumnsContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DeleteMenuItem})
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Index = 0
        Me.DeleteMenuItem.Text = "&Delete"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Available Columns"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(232, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Display Columns"
        '
        'UseDefaultCheckBox
        '
        Me.UseDefaultCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UseDefaultCheckBox.AutoSize = True
        Me.UseDefaultCheckBox.Location = New System.Drawing.Point(384, 8)
        Me.UseDefaultCheckBox.Name = "UseDefaultCheckBox"
        Me.UseDefaultCheckBox.Size = New System.Drawing.Size(82, 17)
        Me.UseDefaultCheckBox.TabIndex = 10
        Me.UseDefaultCheckBox.Text = "Use Default"
        Me.UseDefaultCheckBox.UseVisualStyleBackColor = True
        '
        'FolderColumnsUserControl
        '
        Me.Controls.Add(Me.UseDefaultCheckBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RightListView)
        Me.Controls.Add(Me.LeftListView)
        Me.Name = "FolderColumnsUserControl"
        Me.Size = New System.Drawing.Size(472, 352)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
