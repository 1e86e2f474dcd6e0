Partial Class RuleTreeScalarRangeConditionUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents IncludeNullCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StringPanel As System.Windows.Forms.Panel
    Friend WithEvents ValueMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DatePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueMaxDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ValueMinDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnNameLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleTreeScalarRangeConditionUserControl))
        Me.IncludeNullCheckBox = New System.Windows.Forms.CheckBox
        Me.StringPanel = New System.Windows.Forms.Panel
        Me.ValueMaxTextBox = New System.Windows.Forms.TextBox
        Me.ValueMinTextBox = New System.Windows.Forms.TextBox
        Me.FromLabel = New System.Windows.Forms.Label
        Me.ToLabel = New System.Windows.Forms.Label
        Me.DatePanel = New System.Windows.Forms.Panel
        Me.ValueMaxDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.ValueMinDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DeleteLabel = New System.Windows.Forms.Label
        Me.ColumnNameLabel = New System.Windows.Forms.Label
        Me.StringPanel.SuspendLayout()
        Me.DatePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'IncludeNullCheckBox
        '
        Me.IncludeNullCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IncludeNullCheckBox.Location = New System.Drawing.Point(0, 88)
        Me.IncludeNullCheckBox.Name = "IncludeNullCheckBox"
        Me.IncludeNullCheckBox.Size = New System.Drawing.Size(104, 24)
        Me.IncludeNullCheckBox.TabIndex = 2
        Me.IncludeNullCheckBox.Text = "Include NULL"
        '
        'StringPanel
        '
        Me.StringPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StringPanel.Controls.Add(Me.ValueMaxTextBox)
        Me.StringPanel.Controls.Add(Me.ValueMinTextBox)
        Me.StringPanel.Location = New System.Drawing.Point(40, 32)
        Me.StringPanel.Name = "StringPanel"
        Me.StringPanel.Size = New System.Drawing.Size(328, 56)
        Me.StringPanel.TabIndex = 3
        '
        'ValueMaxTextBox
        '
        Me.ValueMaxTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueMaxTextBox.Location = New System.Drawing.Point(8, 32)
        Me.ValueMaxTextBox.Name = "ValueMaxTextBox"
        Me.ValueMaxTextBox.Size = New System.Drawing.Size(312, 20)
        Me.ValueMaxTextBox.TabIndex = 1
        Me.ValueMaxTextBox.Text = "999"
        '
        'ValueMinTextBox
        '
        Me.ValueMinTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueMinTextBox.Location = New System.Drawing.Point(8, 8)
        Me.ValueMinTextBox.Name = "ValueMinTextBox"
        Me.ValueMinTextBox.Size = New System.Drawing.Size(312, 20)
        Me.ValueMinTextBox.TabIndex = 0
        Me.ValueMinTextBox.Text = "0"
        '
        'FromLabel
        '
        Me.FromLabel.Location = New System.Drawing.Point(0, 40)
        Me.FromLabel.Name = "FromLabel"
        Me.FromLabel.Size = New System.Drawing.Size(40, 23)
        Me.FromLabel.TabIndex = 4
        Me.FromLabel.Text = "From"
        '
        'ToLabel
        '
        Me.ToLabel.Location = New System.Drawing.Point(0, 64)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(40, 23)
        Me.ToLabel.TabIndex = 5
        Me.ToLabel.Text = "To"
        '
        'DatePanel
        '
        Me.DatePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatePanel.Controls.Add(Me.ValueMaxDateTimePicker)
        Me.DatePanel.Controls.Add(Me.ValueMinDateTimePicker)
        Me.DatePanel.Location = New System.Drawing.Point(48, 56)
        Me.DatePanel.Name = "DatePanel"
        Me.DatePanel.Size = New System.Drawing.Size(312, 56)
        Me.DatePanel.TabIndex = 4
        '
        'ValueMaxDateTimePicker
        '
        Me.ValueMaxDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueMaxDateTimePicker.Location = New System.Drawing.Point(8, 32)
        Me.ValueMaxDateTimePicker.Name = "ValueMaxDateTimePicker"
        Me.ValueMaxDateTimePicker.Size = New System.Drawing.Size(296, 20)
        Me.ValueMaxDateTimePicker.TabIndex = 1
        '
        'ValueMinDateTimePicker
        '
        Me.ValueMinDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueMinDateTimePicker.Location = New System.Drawing.Point(8, 8)
        Me.ValueMinDateTimePicker.Name = "ValueMinDateTimePicker"
        Me.ValueMinDateTimePicker.Size = New System.Drawing.Size(296, 20)
        Me.ValueMinDateTimePicker.TabIndex = 0
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        '
        'Label3
        '
        Me.Label3.ImageIndex = 0
        Me.Label3.ImageList = Me.ImageList24
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 8
        '
        'DeleteLabel
        '
        Me.DeleteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteLabel.ImageIndex = 1
        Me.DeleteLabel.ImageList = Me.ImageList24
        Me.DeleteLabel.Location = New System.Drawing.Point(344, 0)
        Me.DeleteLabel.Name = "DeleteLabel"
        Me.DeleteLabel.Size = New System.Drawing.Size(24, 24)
        Me.DeleteLabel.TabIndex = 9
        Me.ToolTip.SetToolTip(Me.DeleteLabel, "Delete")
        '
        'ColumnNameLabel
        '
        Me.ColumnNameLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnNameLabel.Location = New System.Drawing.Point(40, 8)
        Me.ColumnNameLabel.Name = "ColumnNameLabel"
        Me.ColumnNameLabel.Size = New System.Drawing.Size(304, 23)
        Me.ColumnNameLabel.TabIndex = 10
        Me.ColumnNameLabel.Text = "Column Name"
        '
        'RuleTreeScalarRangeConditionUserControl
        '
        Me.Controls.Add(Me.ColumnNameLabel)
        Me.Controls.Add(Me.DeleteLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StringPanel)
        Me.Controls.Add(Me.IncludeNullCheckBox)
        Me.Controls.Add(Me.FromLabel)
        Me.Controls.Add(Me.ToLabel)
        Me.Controls.Add(Me.DatePanel)
        Me.Name = "RuleTreeScalarRangeConditionUserControl"
        Me.Size = New System.Drawing.Size(368, 118)
        Me.StringPanel.ResumeLayout(False)
        Me.StringPanel.PerformLayout()
        Me.DatePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
