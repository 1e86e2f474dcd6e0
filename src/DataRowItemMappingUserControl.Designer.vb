<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataRowItemMappingUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ComparisonColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NoneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ToUpperRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ToLowerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CustomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TrimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents EditCustomMaskButton As System.Windows.Forms.Button
    Friend WithEvents FormatMaskTextBox As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataRowItemMappingUserControl))
        Me.ComparisonColumnComboBox = New System.Windows.Forms.ComboBox
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnLabel = New System.Windows.Forms.Label
        Me.FormatMaskTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.NoneRadioButton = New System.Windows.Forms.RadioButton
        Me.ToUpperRadioButton = New System.Windows.Forms.RadioButton
        Me.ToLowerRadioButton = New System.Windows.Forms.RadioButton
        Me.CustomRadioButton = New System.Windows.Forms.RadioButton
        Me.TrimRadioButton = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.EditCustomMaskButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ComparisonColumnComboBox
        '
        Me.ComparisonColumnComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComparisonColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComparisonColumnComboBox.Location = New System.Drawing.Point(32, 8)
        Me.ComparisonColumnComboBox.Name = "ComparisonColumnComboBox"
        Me.ComparisonColumnComboBox.Size = New System.Drawing.Size(345, 21)
        Me.ComparisonColumnComboBox.TabIndex = 2
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "warning.ico")
        '
        'ColumnLabel
        '
        Me.ColumnLabel.ImageIndex = 0
        Me.ColumnLabel.ImageList = Me.ImageList24
        Me.ColumnLabel.Location = New System.Drawing.Point(0, 8)
        Me.ColumnLabel.Name = "ColumnLabel"
        Me.ColumnLabel.Size = New System.Drawing.Size(24, 24)
        Me.ColumnLabel.TabIndex = 3
        '
        'FormatMaskTextBox
        '
        Me.FormatMaskTextBox.Enabled = False
        Me.FormatMaskTextBox.Location = New System.Drawing.Point(104, 72)
        Me.FormatMaskTextBox.Name = "FormatMaskTextBox"
        Me.FormatMaskTextBox.Size = New System.Drawing.Size(167, 20)
        Me.FormatMaskTextBox.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.ImageIndex = 1
        Me.Label2.ImageList = Me.ImageList24
        Me.Label2.Location = New System.Drawing.Point(0, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 4
        '
        'NoneRadioButton
        '
        Me.NoneRadioButton.AutoSize = True
        Me.NoneRadioButton.Checked = True
        Me.NoneRadioButton.Location = New System.Drawing.Point(32, 48)
        Me.NoneRadioButton.Name = "NoneRadioButton"
        Me.NoneRadioButton.Size = New System.Drawing.Size(51, 17)
        Me.NoneRadioButton.TabIndex = 7
        Me.NoneRadioButton.TabStop = True
        Me.NoneRadioButton.Text = "None"
        Me.NoneRadioButton.UseVisualStyleBackColor = True
        '
        'ToUpperRadioButton
        '
        Me.ToUpperRadioButton.AutoSize = True
        Me.ToUpperRadioButton.Location = New System.Drawing.Point(104, 48)
        Me.ToUpperRadioButton.Name = "ToUpperRadioButton"
        Me.ToUpperRadioButton.Size = New System.Drawing.Size(67, 17)
        Me.ToUpperRadioButton.TabIndex = 8
        Me.ToUpperRadioButton.Text = "ToUpper"
        Me.ToUpperRadioButton.UseVisualStyleBackColor = True
        '
        'ToLowerRadioButton
        '
        Me.ToLowerRadioButton.AutoSize = True
        Me.ToLowerRadioButton.Location = New System.Drawing.Point(176, 48)
        Me.ToLowerRadioButton.Name = "ToLowerRadioButton"
        Me.ToLowerRadioButton.Size = New System.Drawing.Size(67, 17)
        Me.ToLowerRadioButton.TabIndex = 9
        Me.ToLowerRadioButton.Text = "ToLower"
        Me.ToLowerRadioButton.UseVisualStyleBackColor = True
        '
        'CustomRadioButton
        '
        Me.CustomRadioButton.AutoSize = True
        Me.CustomRadioButton.Location = New System.Drawing.Point(32, 72)
        Me.CustomRadioButton.Name = "CustomRadioButton"
        Me.CustomRadioButton.Size = New System.Drawing.Size(60, 17)
        Me.CustomRadioButton.TabIndex = 10
        Me.CustomRadioButton.Text = "Custom"
        Me.CustomRadioButton.UseVisualStyleBackColor = True
        '
        'TrimRadioButton
        '
        Me.TrimRadioButton.AutoSize = True
        Me.TrimRadioButton.Location = New System.Drawing.Point(256, 48)
        Me.TrimRadioButton.Name = "TrimRadioButton"
        Me.TrimRadioButton.Size = New System.Drawing.Size(45, 17)
        Me.TrimRadioButton.TabIndex = 11
        Me.TrimRadioButton.Text = "Trim"
        Me.TrimRadioButton.UseVisualStyleBackColor = True
        '
        'EditCustomMaskButton
        '
        Me.EditCustomMaskButton.Location = New System.Drawing.Point(277, 71)
        Me.EditCustomMaskButton.Name = "EditCustomMaskButton"
        Me.EditCustomMaskButton.Size = New System.Drawing.Size(24, 23)
        Me.EditCustomMaskButton.TabIndex = 12
        Me.EditCustomMaskButton.Text = "..."
        Me.EditCustomMaskButton.UseVisualStyleBackColor = True
        '
        'DataRowItemMappingUserControl
        '
        Me.Controls.Add(Me.EditCustomMaskButton)
        Me.Controls.Add(Me.TrimRadioButton)
        Me.Controls.Add(Me.CustomRadioButton)
        Me.Controls.Add(Me.ToLowerRadioButton)
        Me.Controls.Add(Me.ToUpperRadioButton)
        Me.Controls.Add(Me.NoneRadioButton)
        Me.Controls.Add(Me.FormatMaskTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ColumnLabel)
        Me.Controls.Add(Me.ComparisonColumnComboBox)
        Me.Name = "DataRowItemMappingUserControl"
        Me.Size = New System.Drawing.Size(385, 102)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
