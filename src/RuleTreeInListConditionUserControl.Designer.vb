<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleTreeInListConditionUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents IncludeNullCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ItemsListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents ItemsListContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents DeleteLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnNameLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeInListConditionUserControl))
        Me.IncludeNullCheckBox = New System.Windows.Forms.CheckBox
        Me.ItemsListBox = New System.Windows.Forms.CheckedListBox
        Me.ItemsListContextMenu = New System.Windows.Forms.ContextMenu
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.DeleteLabel = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ColumnNameLabel = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'IncludeNullCheckBox
        '
        Me.IncludeNullCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IncludeNullCheckBox.Location = New System.Drawing.Point(0, 232)
        Me.IncludeNullCheckBox.Name = "IncludeNullCheckBox"
        Me.IncludeNullCheckBox.Size = New System.Drawing.Size(104, 24)
        Me.IncludeNullCheckBox.TabIndex = 1
        Me.IncludeNullCheckBox.Text = "Include NULL"
        '
        'ItemsListBox
        '
        Me.ItemsListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsListBox.CheckOnClick = True
        Me.ItemsListBox.ContextMenu = Me.ItemsListContextMenu
        Me.ItemsListBox.IntegralHeight = False
        Me.ItemsListBox.Location = New System.Drawing.Point(0, 24)
        Me.ItemsListBox.Name = "ItemsListBox"
        Me.ItemsListBox.Size = New System.Drawing.Size(320, 200)
        Me.ItemsListBox.TabIndex = 2
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        '
        'DeleteLabel
        '
        Me.DeleteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteLabel.ImageIndex = 1
        Me.DeleteLabel.ImageList = Me.ImageList24
        Me.DeleteLabel.Location = New System.Drawing.Point(296, 0)
        Me.DeleteLabel.Name = "DeleteLabel"
        Me.DeleteLabel.Size = New System.Drawing.Size(24, 24)
        Me.DeleteLabel.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.DeleteLabel, "Delete")
        '
        'Label3
        '
        Me.Label3.ImageIndex = 0
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 10
        '
        'ColumnNameLabel
        '
        Me.ColumnNameLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnNameLabel.Location = New System.Drawing.Point(24, 0)
        Me.ColumnNameLabel.Name = "ColumnNameLabel"
        Me.ColumnNameLabel.Size = New System.Drawing.Size(264, 24)
        Me.ColumnNameLabel.TabIndex = 12
        Me.ColumnNameLabel.Text = "Column Name"
        Me.ColumnNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RuleTreeInListConditionUserControl
        '
        Me.Controls.Add(Me.ColumnNameLabel)
        Me.Controls.Add(Me.DeleteLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ItemsListBox)
        Me.Controls.Add(Me.IncludeNullCheckBox)
        Me.Name = "RuleTreeInListConditionUserControl"
        Me.Size = New System.Drawing.Size(320, 256)
        Me.ResumeLayout(False)

    End Sub
End Class
