<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserPropertiesForm
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗體設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows 窗體設計工具所需的程序
    '可以使用 Windows 窗體設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
 Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserPropertiesForm))
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.CellFetchListView = New System.Windows.Forms.ListView()
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CellFetchRegexTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CellFetchDescTextBox = New System.Windows.Forms.TextBox()
        Me.CellFetchForePanel = New System.Windows.Forms.Panel()
        Me.CellFetchBackPanel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CellStyleToolStrip = New System.Windows.Forms.ToolStrip()
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NavUpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NavDownToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AddToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.NullToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XMLInvalidCharsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegularExpressionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CellFetchEnabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.FormCloseButton = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.CellStyleToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'CellFetchListView
        '
        Me.CellFetchListView.HideSelection = False
        Me.CellFetchListView.Location = New System.Drawing.Point(16, 80)
        Me.CellFetchListView.MultiSelect = False
        Me.CellFetchListView.Name = "CellFetchListView"
        Me.CellFetchListView.Size = New System.Drawing.Size(216, 72)
        Me.CellFetchListView.SmallImageList = Me.ImageList16
        Me.CellFetchListView.TabIndex = 11
        Me.CellFetchListView.UseCompatibleStateImageBehavior = False
        Me.CellFetchListView.View = System.Windows.Forms.View.Details
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "table_selection_cell.ico")
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(0, 262)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Fore"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(0, 286)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 23)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Back"
        '
        'CellFetchRegexTextBox
        '
        Me.CellFetchRegexTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CellFetchRegexTextBox.Location = New System.Drawing.Point(48, 310)
        Me.CellFetchRegexTextBox.Name = "CellFetchRegexTextBox"
        Me.CellFetchRegexTextBox.Size = New System.Drawing.Size(288, 20)
        Me.CellFetchRegexTextBox.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(0, 310)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 23)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Regex"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(0, 238)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 23)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Name"
        '
        'CellFetchDescTextBox
        '
        Me.CellFetchDescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CellFetchDescTextBox.Location = New System.Drawing.Point(48, 238)
        Me.CellFetchDescTextBox.Name = "CellFetchDescTextBox"
        Me.CellFetchDescTextBox.Size = New System.Drawing.Size(288, 20)
        Me.CellFetchDescTextBox.TabIndex = 16
        '
        'CellFetchForePanel
        '
        Me.CellFetchForePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CellFetchForePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CellFetchForePanel.Location = New System.Drawing.Point(48, 262)
        Me.CellFetchForePanel.Name = "CellFetchForePanel"
        Me.CellFetchForePanel.Size = New System.Drawing.Size(288, 24)
        Me.CellFetchForePanel.TabIndex = 18
        '
        'CellFetchBackPanel
        '
        Me.CellFetchBackPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CellFetchBackPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CellFetchBackPanel.Location = New System.Drawing.Point(48, 286)
        Me.CellFetchBackPanel.Name = "CellFetchBackPanel"
        Me.CellFetchBackPanel.Size = New System.Drawing.Size(288, 24)
        Me.CellFetchBackPanel.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.CellFetchListView)
        Me.Panel1.Controls.Add(Me.CellStyleToolStrip)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(336, 232)
        Me.Panel1.TabIndex = 23
        '
        'CellStyleToolStrip
        '
        Me.CellStyleToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CellStyleToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.CellStyleToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripSplitButton, Me.DeleteToolStripButton, Me.NavUpToolStripButton, Me.NavDownToolStripButton})
        Me.CellStyleToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.CellStyleToolStrip.Name = "CellStyleToolStrip"
        Me.CellStyleToolStrip.Size = New System.Drawing.Size(336, 31)
        Me.CellStyleToolStrip.TabIndex = 13
        Me.CellStyleToolStrip.Text = "ToolStrip1"
        '
        'DeleteToolStripButton
        '
        Me.DeleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteToolStripButton.Image = CType(resources.GetObject("DeleteToolStripButton.Image"), System.Drawing.Image)
        Me.DeleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteToolStripButton.Name = "DeleteToolStripButton"
        Me.DeleteToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.DeleteToolStripButton.Text = "ToolStripButton"
        Me.DeleteToolStripButton.ToolTipText = "Delete"
        '
        'NavUpToolStripButton
        '
        Me.NavUpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NavUpToolStripButton.Image = CType(resources.GetObject("NavUpToolStripButton.Image"), System.Drawing.Image)
        Me.NavUpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NavUpToolStripButton.Name = "NavUpToolStripButton"
        Me.NavUpToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.NavUpToolStripButton.Text = "ToolStripButton1"
        Me.NavUpToolStripButton.ToolTipText = "Move up"
        '
        'NavDownToolStripButton
        '
        Me.NavDownToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NavDownToolStripButton.Image = CType(resources.GetObject("NavDownToolStripButton.Image"), System.Drawing.Image)
        Me.NavDownToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NavDownToolStripButton.Name = "NavDownToolStripButton"
        Me.NavDownToolStripButton.Size = New System.Drawing.Size(28, 28)
        Me.NavDownToolStripButton.Text = "ToolStripButton1"
        Me.NavDownToolStripButton.ToolTipText = "Move down"
        '
        'AddToolStripSplitButton
        '
        Me.AddToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NullToolStripMenuItem, Me.XMLInvalidCharsToolStripMenuItem, Me.RegularExpressionToolStripMenuItem})
        Me.AddToolStripSplitButton.Image = CType(resources.GetObject("AddToolStripSplitButton.Image"), System.Drawing.Image)
        Me.AddToolStripSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddToolStripSplitButton.Name = "AddToolStripSplitButton"
        Me.AddToolStripSplitButton.Size = New System.Drawing.Size(40, 28)
        Me.AddToolStripSplitButton.Text = "ToolStripSplitButton1"
        Me.AddToolStripSplitButton.ToolTipText = "Add..."
        '
        'NullToolStripMenuItem
        '
        Me.NullToolStripMenuItem.Name = "NullToolStripMenuItem"
        Me.NullToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.NullToolStripMenuItem.Text = "Null"
        Me.NullToolStripMenuItem.ToolTipText = "Tests for SQL NULL"
        '
        'XMLInvalidCharsToolStripMenuItem
        '
        Me.XMLInvalidCharsToolStripMenuItem.Name = "XMLInvalidCharsToolStripMenuItem"
        Me.XMLInvalidCharsToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.XMLInvalidCharsToolStripMenuItem.Text = "XML Invalid Chars"
        Me.XMLInvalidCharsToolStripMenuItem.ToolTipText = "Tests for invalid W3 XML characters"
        '
        'RegularExpressionToolStripMenuItem
        '
        Me.RegularExpressionToolStripMenuItem.Name = "RegularExpressionToolStripMenuItem"
        Me.RegularExpressionToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.RegularExpressionToolStripMenuItem.Text = "Regular Expression"
        Me.RegularExpressionToolStripMenuItem.ToolTipText = "Tests for a match with a user defined regular expression"
        '
        'CellFetchEnabledCheckBox
        '
        Me.CellFetchEnabledCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CellFetchEnabledCheckBox.AutoSize = True
        Me.CellFetchEnabledCheckBox.Location = New System.Drawing.Point(48, 334)
        Me.CellFetchEnabledCheckBox.Name = "CellFetchEnabledCheckBox"
        Me.CellFetchEnabledCheckBox.Size = New System.Drawing.Size(65, 17)
        Me.CellFetchEnabledCheckBox.TabIndex = 24
        Me.CellFetchEnabledCheckBox.Text = "Enabled"
        Me.CellFetchEnabledCheckBox.UseVisualStyleBackColor = True
        '
        'FormCloseButton
        '
        Me.FormCloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCloseButton.Location = New System.Drawing.Point(261, 336)
        Me.FormCloseButton.Name = "FormCloseButton"
        Me.FormCloseButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCloseButton.TabIndex = 25
        Me.FormCloseButton.Text = "Close"
        Me.FormCloseButton.UseVisualStyleBackColor = True
        '
        'UserPropertiesForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 364)
        Me.Controls.Add(Me.FormCloseButton)
        Me.Controls.Add(Me.CellFetchEnabledCheckBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CellFetchBackPanel)
        Me.Controls.Add(Me.CellFetchForePanel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CellFetchDescTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CellFetchRegexTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "UserPropertiesForm"
        Me.Text = "Grid cell conditional formatting"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.CellStyleToolStrip.ResumeLayout(False)
        Me.CellStyleToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents CellFetchListView As System.Windows.Forms.ListView
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CellFetchRegexTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CellFetchDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellFetchForePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CellStyleDownToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents CellFetchEnabledCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CellStyleToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NavUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NavDownToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FormCloseButton As System.Windows.Forms.Button
    Friend WithEvents AddToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents NullToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMLInvalidCharsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegularExpressionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CellFetchBackPanel As System.Windows.Forms.Panel

End Class
