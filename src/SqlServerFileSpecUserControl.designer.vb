<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SqlServerFileSpecUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrimaryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SizeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GrowthNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSizeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChangeDirButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.FilenameTextBox = New System.Windows.Forms.TextBox()
        Me.PrimaryCheckBox = New System.Windows.Forms.CheckBox()
        Me.SizeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.GrowthNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSizeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ChangeDirButton = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.SizeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrowthNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxSizeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Filename"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Size (Mb)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Max Size (Mb)"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 23)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Growth (Mb)"
        '
        'NameTextBox
        '
        Me.NameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameTextBox.Location = New System.Drawing.Point(120, 32)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(392, 20)
        Me.NameTextBox.TabIndex = 17
        '
        'FilenameTextBox
        '
        Me.FilenameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilenameTextBox.Location = New System.Drawing.Point(120, 56)
        Me.FilenameTextBox.Name = "FilenameTextBox"
        Me.FilenameTextBox.Size = New System.Drawing.Size(360, 20)
        Me.FilenameTextBox.TabIndex = 18
        '
        'PrimaryCheckBox
        '
        Me.PrimaryCheckBox.Location = New System.Drawing.Point(120, 0)
        Me.PrimaryCheckBox.Name = "PrimaryCheckBox"
        Me.PrimaryCheckBox.Size = New System.Drawing.Size(312, 24)
        Me.PrimaryCheckBox.TabIndex = 22
        Me.PrimaryCheckBox.Text = "Use Primary"
        '
        'SizeNumericUpDown
        '
        Me.SizeNumericUpDown.Location = New System.Drawing.Point(120, 80)
        Me.SizeNumericUpDown.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.SizeNumericUpDown.Name = "SizeNumericUpDown"
        Me.SizeNumericUpDown.Size = New System.Drawing.Size(88, 20)
        Me.SizeNumericUpDown.TabIndex = 23
        '
        'GrowthNumericUpDown
        '
        Me.GrowthNumericUpDown.Location = New System.Drawing.Point(120, 128)
        Me.GrowthNumericUpDown.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.GrowthNumericUpDown.Name = "GrowthNumericUpDown"
        Me.GrowthNumericUpDown.Size = New System.Drawing.Size(88, 20)
        Me.GrowthNumericUpDown.TabIndex = 25
        '
        'MaxSizeNumericUpDown
        '
        Me.MaxSizeNumericUpDown.Location = New System.Drawing.Point(120, 104)
        Me.MaxSizeNumericUpDown.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.MaxSizeNumericUpDown.Name = "MaxSizeNumericUpDown"
        Me.MaxSizeNumericUpDown.Size = New System.Drawing.Size(88, 20)
        Me.MaxSizeNumericUpDown.TabIndex = 24
        '
        'ChangeDirButton
        '
        Me.ChangeDirButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChangeDirButton.Location = New System.Drawing.Point(488, 56)
        Me.ChangeDirButton.Name = "ChangeDirButton"
        Me.ChangeDirButton.Size = New System.Drawing.Size(24, 23)
        Me.ChangeDirButton.TabIndex = 26
        Me.ChangeDirButton.Text = "..."
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(216, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 32)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Specify zero to use server defaults"
        '
        'SqlServerFileSpecUserControl
        '
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ChangeDirButton)
        Me.Controls.Add(Me.GrowthNumericUpDown)
        Me.Controls.Add(Me.MaxSizeNumericUpDown)
        Me.Controls.Add(Me.SizeNumericUpDown)
        Me.Controls.Add(Me.PrimaryCheckBox)
        Me.Controls.Add(Me.FilenameTextBox)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "SqlServerFileSpecUserControl"
        Me.Size = New System.Drawing.Size(520, 160)
        CType(Me.SizeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrowthNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxSizeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
