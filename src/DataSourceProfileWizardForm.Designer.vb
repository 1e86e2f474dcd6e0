<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSourceProfileWizardForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceProfileWizardForm))
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.FillPanel = New System.Windows.Forms.Panel
        Me.LOVUniqueLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.LOVDuplicatesLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label6 = New System.Windows.Forms.Label
        Me.LOVLinkLabel = New System.Windows.Forms.LinkLabel
        Me.SourceLeftDescTextBox = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.ColumnsListView = New System.Windows.Forms.ListView
        Me.LOVAnalyseLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.SQlNullLinkLabel = New System.Windows.Forms.LinkLabel
        Me.LOVLimitNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.LOVPatternLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ImageList32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ActionsListView = New System.Windows.Forms.ListView
        Me.GoButton = New System.Windows.Forms.Button
        Me.ActionsPanel = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.FillPanel.SuspendLayout()
        CType(Me.LOVLimitNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionsPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "")
        Me.ImageList16.Images.SetKeyName(2, "")
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        Me.ImageList24.Images.SetKeyName(3, "")
        Me.ImageList24.Images.SetKeyName(4, "")
        Me.ImageList24.Images.SetKeyName(5, "")
        Me.ImageList24.Images.SetKeyName(6, "")
        Me.ImageList24.Images.SetKeyName(7, "")
        Me.ImageList24.Images.SetKeyName(8, "")
        Me.ImageList24.Images.SetKeyName(9, "")
        Me.ImageList24.Images.SetKeyName(10, "")
        Me.ImageList24.Images.SetKeyName(11, "")
        Me.ImageList24.Images.SetKeyName(12, "")
        Me.ImageList24.Images.SetKeyName(13, "")
        '
        'FillPanel
        '
        Me.FillPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FillPanel.Controls.Add(Me.LOVUniqueLinkLabel)
        Me.FillPanel.Controls.Add(Me.Label1)
        Me.FillPanel.Controls.Add(Me.LOVDuplicatesLinkLabel)
        Me.FillPanel.Controls.Add(Me.Label6)
        Me.FillPanel.Controls.Add(Me.LOVLinkLabel)
        Me.FillPanel.Controls.Add(Me.SourceLeftDescTextBox)
        Me.FillPanel.Controls.Add(Me.Label9)
        Me.FillPanel.Controls.Add(Me.ColumnsListView)
        Me.FillPanel.Controls.Add(Me.LOVAnalyseLinkLabel)
        Me.FillPanel.Controls.Add(Me.Label2)
        Me.FillPanel.Controls.Add(Me.SQlNullLinkLabel)
        Me.FillPanel.Controls.Add(Me.LOVLimitNumericUpDown)
        Me.FillPanel.Controls.Add(Me.Label3)
        Me.FillPanel.Controls.Add(Me.LOVPatternLinkLabel)
        Me.FillPanel.Controls.Add(Me.Label4)
        Me.FillPanel.Location = New System.Drawing.Point(0, 40)
        Me.FillPanel.Name = "FillPanel"
        Me.FillPanel.Size = New System.Drawing.Size(664, 245)
        Me.FillPanel.TabIndex = 59
        '
        'LOVUniqueLinkLabel
        '
        Me.LOVUniqueLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVUniqueLinkLabel.Location = New System.Drawing.Point(304, 128)
        Me.LOVUniqueLinkLabel.Name = "LOVUniqueLinkLabel"
        Me.LOVUniqueLinkLabel.Size = New System.Drawing.Size(216, 16)
        Me.LOVUniqueLinkLabel.TabIndex = 69
        Me.LOVUniqueLinkLabel.TabStop = True
        Me.LOVUniqueLinkLabel.Text = "Show unique instances"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(304, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Source"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LOVDuplicatesLinkLabel
        '
        Me.LOVDuplicatesLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVDuplicatesLinkLabel.Location = New System.Drawing.Point(304, 104)
        Me.LOVDuplicatesLinkLabel.Name = "LOVDuplicatesLinkLabel"
        Me.LOVDuplicatesLinkLabel.Size = New System.Drawing.Size(216, 16)
        Me.LOVDuplicatesLinkLabel.TabIndex = 67
        Me.LOVDuplicatesLinkLabel.TabStop = True
        Me.LOVDuplicatesLinkLabel.Text = "Show duplicates"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.ImageIndex = 13
        Me.Label6.ImageList = Me.ImageList24
        Me.Label6.Location = New System.Drawing.Point(272, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 24)
        Me.Label6.TabIndex = 68
        '
        'LOVLinkLabel
        '
        Me.LOVLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVLinkLabel.Location = New System.Drawing.Point(304, 48)
        Me.LOVLinkLabel.Name = "LOVLinkLabel"
        Me.LOVLinkLabel.Size = New System.Drawing.Size(200, 16)
        Me.LOVLinkLabel.TabIndex = 66
        Me.LOVLinkLabel.TabStop = True
        Me.LOVLinkLabel.Text = "Show a list of values"
        '
        'SourceLeftDescTextBox
        '
        Me.SourceLeftDescTextBox.AllowDrop = True
        Me.SourceLeftDescTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceLeftDescTextBox.Location = New System.Drawing.Point(376, 8)
        Me.SourceLeftDescTextBox.Name = "SourceLeftDescTextBox"
        Me.SourceLeftDescTextBox.ReadOnly = True
        Me.SourceLeftDescTextBox.Size = New System.Drawing.Size(280, 20)
        Me.SourceLeftDescTextBox.TabIndex = 43
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.ImageIndex = 2
        Me.Label9.ImageList = Me.ImageList24
        Me.Label9.Location = New System.Drawing.Point(272, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 24)
        Me.Label9.TabIndex = 46
        '
        'ColumnsListView
        '
        Me.ColumnsListView.AllowDrop = True
        Me.ColumnsListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ColumnsListView.FullRowSelect = True
        Me.ColumnsListView.HideSelection = False
        Me.ColumnsListView.Location = New System.Drawing.Point(8, 8)
        Me.ColumnsListView.Name = "ColumnsListView"
        Me.ColumnsListView.Size = New System.Drawing.Size(256, 229)
        Me.ColumnsListView.SmallImageList = Me.ImageList16
        Me.ColumnsListView.TabIndex = 54
        Me.ColumnsListView.UseCompatibleStateImageBehavior = False
        Me.ColumnsListView.View = System.Windows.Forms.View.Details
        '
        'LOVAnalyseLinkLabel
        '
        Me.LOVAnalyseLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVAnalyseLinkLabel.Location = New System.Drawing.Point(304, 72)
        Me.LOVAnalyseLinkLabel.Name = "LOVAnalyseLinkLabel"
        Me.LOVAnalyseLinkLabel.Size = New System.Drawing.Size(232, 16)
        Me.LOVAnalyseLinkLabel.TabIndex = 0
        Me.LOVAnalyseLinkLabel.TabStop = True
        Me.LOVAnalyseLinkLabel.Text = "Show a list of values if there are less than"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.ImageIndex = 11
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(272, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 1
        '
        'SQlNullLinkLabel
        '
        Me.SQlNullLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SQlNullLinkLabel.Location = New System.Drawing.Point(304, 200)
        Me.SQlNullLinkLabel.Name = "SQlNullLinkLabel"
        Me.SQlNullLinkLabel.Size = New System.Drawing.Size(224, 16)
        Me.SQlNullLinkLabel.TabIndex = 0
        Me.SQlNullLinkLabel.TabStop = True
        Me.SQlNullLinkLabel.Text = "Show Null's"
        '
        'LOVLimitNumericUpDown
        '
        Me.LOVLimitNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVLimitNumericUpDown.Location = New System.Drawing.Point(536, 72)
        Me.LOVLimitNumericUpDown.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.LOVLimitNumericUpDown.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.LOVLimitNumericUpDown.Name = "LOVLimitNumericUpDown"
        Me.LOVLimitNumericUpDown.Size = New System.Drawing.Size(72, 20)
        Me.LOVLimitNumericUpDown.TabIndex = 65
        Me.LOVLimitNumericUpDown.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.ImageIndex = 0
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(272, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 1
        '
        'LOVPatternLinkLabel
        '
        Me.LOVPatternLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOVPatternLinkLabel.Location = New System.Drawing.Point(304, 160)
        Me.LOVPatternLinkLabel.Name = "LOVPatternLinkLabel"
        Me.LOVPatternLinkLabel.Size = New System.Drawing.Size(216, 16)
        Me.LOVPatternLinkLabel.TabIndex = 0
        Me.LOVPatternLinkLabel.TabStop = True
        Me.LOVPatternLinkLabel.Text = "Show patterns"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.ImageIndex = 12
        Me.Label4.ImageList = Me.ImageList24
        Me.Label4.Location = New System.Drawing.Point(272, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(40, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 23)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "Name"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(104, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(552, 20)
        Me.DescriptionTextBox.TabIndex = 61
        '
        'Label5
        '
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.ImageIndex = 10
        Me.Label5.ImageList = Me.ImageList24
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 60
        '
        'ImageList32
        '
        Me.ImageList32.ImageStream = CType(resources.GetObject("ImageList32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList32.Images.SetKeyName(0, "")
        '
        'ActionsListView
        '
        Me.ActionsListView.AllowDrop = True
        Me.ActionsListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ActionsListView.FullRowSelect = True
        Me.ActionsListView.HideSelection = False
        Me.ActionsListView.Location = New System.Drawing.Point(8, 8)
        Me.ActionsListView.Name = "ActionsListView"
        Me.ActionsListView.Size = New System.Drawing.Size(648, 180)
        Me.ActionsListView.SmallImageList = Me.ImageList16
        Me.ActionsListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ActionsListView.TabIndex = 55
        Me.ActionsListView.UseCompatibleStateImageBehavior = False
        Me.ActionsListView.View = System.Windows.Forms.View.Details
        '
        'GoButton
        '
        Me.GoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GoButton.Location = New System.Drawing.Point(504, 196)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(75, 23)
        Me.GoButton.TabIndex = 64
        Me.GoButton.Text = "Execute"
        '
        'ActionsPanel
        '
        Me.ActionsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionsPanel.Controls.Add(Me.Label7)
        Me.ActionsPanel.Controls.Add(Me.FormCancelButton)
        Me.ActionsPanel.Controls.Add(Me.ActionsListView)
        Me.ActionsPanel.Controls.Add(Me.GoButton)
        Me.ActionsPanel.Location = New System.Drawing.Point(0, 285)
        Me.ActionsPanel.Name = "ActionsPanel"
        Me.ActionsPanel.Size = New System.Drawing.Size(664, 224)
        Me.ActionsPanel.TabIndex = 65
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(8, 192)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(384, 23)
        Me.Label7.TabIndex = 66
        Me.Label7.Text = "To begin processing these actions press Execute"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.Location = New System.Drawing.Point(584, 196)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FormCancelButton.TabIndex = 65
        Me.FormCancelButton.Text = "Cancel"
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.DescriptionTextBox)
        Me.TopPanel.Controls.Add(Me.Label5)
        Me.TopPanel.Controls.Add(Me.Label10)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(664, 40)
        Me.TopPanel.TabIndex = 66
        '
        'DataSourceProfileWizardForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 509)
        Me.Controls.Add(Me.FillPanel)
        Me.Controls.Add(Me.ActionsPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Name = "DataSourceProfileWizardForm"
        Me.Text = "Profile Wizard"
        Me.FillPanel.ResumeLayout(False)
        Me.FillPanel.PerformLayout()
        CType(Me.LOVLimitNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionsPanel.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FillPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SourceLeftDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageList32 As System.Windows.Forms.ImageList
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LOVAnalyseLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SQlNullLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LOVLimitNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents LOVLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LOVPatternLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LOVDuplicatesLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColumnsListView As System.Windows.Forms.ListView
    Friend WithEvents ActionsListView As System.Windows.Forms.ListView
    Friend WithEvents LOVUniqueLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GoButton As System.Windows.Forms.Button
End Class
