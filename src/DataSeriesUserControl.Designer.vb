Partial Class DataSeriesUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents XColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents YColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ShowHighlightedRowsLabel As System.Windows.Forms.Label
    Friend WithEvents FilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EditFilterButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LineStyleColorPanel As System.Windows.Forms.Panel
    Friend WithEvents VisibleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PlotStyleColorPanel As System.Windows.Forms.Panel
    Friend WithEvents LegendTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.XColumnComboBox = New System.Windows.Forms.ComboBox
        Me.YColumnComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.EditFilterButton = New System.Windows.Forms.Button
        Me.FilterCheckBox = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LineStyleColorPanel = New System.Windows.Forms.Panel
        Me.VisibleCheckBox = New System.Windows.Forms.CheckBox
        Me.PlotStyleColorPanel = New System.Windows.Forms.Panel
        Me.LegendTextBox = New System.Windows.Forms.TextBox
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShowHighlightedRowsLabel = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'XColumnComboBox
        '
        Me.XColumnComboBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.XColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.XColumnComboBox.Location = New System.Drawing.Point(52, 32)
        Me.XColumnComboBox.Name = "XColumnComboBox"
        Me.XColumnComboBox.Size = New System.Drawing.Size(276, 21)
        Me.XColumnComboBox.TabIndex = 0
        '
        'YColumnComboBox
        '
        Me.YColumnComboBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.YColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.YColumnComboBox.Location = New System.Drawing.Point(52, 56)
        Me.YColumnComboBox.Name = "YColumnComboBox"
        Me.YColumnComboBox.Size = New System.Drawing.Size(276, 21)
        Me.YColumnComboBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(30, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(30, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EditFilterButton
        '
        Me.EditFilterButton.Location = New System.Drawing.Point(52, 112)
        Me.EditFilterButton.Name = "EditFilterButton"
        Me.EditFilterButton.Size = New System.Drawing.Size(75, 23)
        Me.EditFilterButton.TabIndex = 11
        Me.EditFilterButton.Text = "Edit..."
        '
        'FilterCheckBox
        '
        Me.FilterCheckBox.Location = New System.Drawing.Point(168, 113)
        Me.FilterCheckBox.Name = "FilterCheckBox"
        Me.FilterCheckBox.Size = New System.Drawing.Size(57, 24)
        Me.FilterCheckBox.TabIndex = 6
        Me.FilterCheckBox.Text = "Filter"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(130, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Line"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(242, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Plot"
        '
        'LineStyleColorPanel
        '
        Me.LineStyleColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LineStyleColorPanel.Location = New System.Drawing.Point(52, 83)
        Me.LineStyleColorPanel.Name = "LineStyleColorPanel"
        Me.LineStyleColorPanel.Size = New System.Drawing.Size(72, 24)
        Me.LineStyleColorPanel.TabIndex = 7
        '
        'VisibleCheckBox
        '
        Me.VisibleCheckBox.Checked = True
        Me.VisibleCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VisibleCheckBox.Location = New System.Drawing.Point(280, 83)
        Me.VisibleCheckBox.Name = "VisibleCheckBox"
        Me.VisibleCheckBox.Size = New System.Drawing.Size(54, 24)
        Me.VisibleCheckBox.TabIndex = 6
        Me.VisibleCheckBox.Text = "Show"
        '
        'PlotStyleColorPanel
        '
        Me.PlotStyleColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PlotStyleColorPanel.Location = New System.Drawing.Point(168, 83)
        Me.PlotStyleColorPanel.Name = "PlotStyleColorPanel"
        Me.PlotStyleColorPanel.Size = New System.Drawing.Size(72, 24)
        Me.PlotStyleColorPanel.TabIndex = 8
        '
        'LegendTextBox
        '
        Me.LegendTextBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.LegendTextBox.Location = New System.Drawing.Point(32, 0)
        Me.LegendTextBox.Name = "LegendTextBox"
        Me.LegendTextBox.Size = New System.Drawing.Size(295, 20)
        Me.LegendTextBox.TabIndex = 11
        Me.LegendTextBox.Text = "Title"
        '
        'ShowHighlightedRowsLabel
        '
        Me.ShowHighlightedRowsLabel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.ShowHighlightedRowsLabel.Image = My.Resources.Resources.view
        Me.ShowHighlightedRowsLabel.Location = New System.Drawing.Point(276, 112)
        Me.ShowHighlightedRowsLabel.Name = "ShowHighlightedRowsLabel"
        Me.ShowHighlightedRowsLabel.Size = New System.Drawing.Size(24, 24)
        Me.ShowHighlightedRowsLabel.TabIndex = 10
        Me.ToolTips.SetToolTip(Me.ShowHighlightedRowsLabel, "Highlight Rows")
        '
        'Label7
        '
        Me.Label7.Image = My.Resources.Resources.colors
        Me.Label7.Location = New System.Drawing.Point(3, 110)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 24)
        Me.Label7.TabIndex = 18
        '
        'Label9
        '
        Me.Label9.Image = My.Resources.Resources.column
        Me.Label9.Location = New System.Drawing.Point(0, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 24)
        Me.Label9.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.Image = My.Resources.Resources.palette
        Me.Label8.Location = New System.Drawing.Point(1, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 24)
        Me.Label8.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.Image = My.Resources.Resources.column
        Me.Label6.Location = New System.Drawing.Point(0, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 24)
        Me.Label6.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.Image = My.Resources.Resources.text
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 13
        '
        'DataSeriesUserControl
        '
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LegendTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LineStyleColorPanel)
        Me.Controls.Add(Me.VisibleCheckBox)
        Me.Controls.Add(Me.PlotStyleColorPanel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FilterCheckBox)
        Me.Controls.Add(Me.YColumnComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.XColumnComboBox)
        Me.Controls.Add(Me.ShowHighlightedRowsLabel)
        Me.Controls.Add(Me.EditFilterButton)
        Me.Name = "DataSeriesUserControl"
        Me.Size = New System.Drawing.Size(332, 148)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
