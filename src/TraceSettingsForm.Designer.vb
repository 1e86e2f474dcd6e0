Partial Public Class TraceSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TraceToFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TraceFilenameButton As System.Windows.Forms.Button
    Friend WithEvents TraceFilenameOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TraceDetailListBox As System.Windows.Forms.ListBox
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents TraceToWindowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TraceFilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StopAllTracesButton As System.Windows.Forms.Button
    Friend WithEvents TraceFilenameSaveFileDialog As System.Windows.Forms.SaveFileDialog

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TraceToFileCheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TraceFilenameButton = New System.Windows.Forms.Button
        Me.TraceFilenameTextBox = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TraceToWindowCheckBox = New System.Windows.Forms.CheckBox
        Me.StopAllTracesButton = New System.Windows.Forms.Button
        Me.TraceFilenameOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TraceDetailListBox = New System.Windows.Forms.ListBox
        Me.FormOKButton = New System.Windows.Forms.Button
        Me.FormCancelButton = New System.Windows.Forms.Button
        Me.TraceFilenameSaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TraceToFileCheckBox
        '
        Me.TraceToFileCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.TraceToFileCheckBox.Name = "TraceToFileCheckBox"
        Me.TraceToFileCheckBox.TabIndex = 0
        Me.TraceToFileCheckBox.Text = "Trace to Logfile"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TraceFilenameButton)
        Me.GroupBox1.Controls.Add(Me.TraceFilenameTextBox)
        Me.GroupBox1.Controls.Add(Me.TraceToFileCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 80)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Log File"
        '
        'TraceFilenameButton
        '
        Me.TraceFilenameButton.Location = New System.Drawing.Point(384, 48)
        Me.TraceFilenameButton.Name = "TraceFilenameButton"
        Me.TraceFilenameButton.TabIndex = 2
        Me.TraceFilenameButton.Text = "Browse ..."
        '
        'TraceFilenameTextBox
        '
        Me.TraceFilenameTextBox.Location = New System.Drawing.Point(8, 48)
        Me.TraceFilenameTextBox.Name = "TraceFilenameTextBox"
        Me.TraceFilenameTextBox.Size = New System.Drawing.Size(360, 20)
        Me.TraceFilenameTextBox.TabIndex = 1
        Me.TraceFilenameTextBox.Text = "c:\trace.log"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TraceToWindowCheckBox)
        Me.GroupBox2.Controls.Add(Me.StopAllTracesButton)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(472, 48)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Window"
        '
        'TraceToWindowCheckBox
        '
        Me.TraceToWindowCheckBox.Checked = True
        Me.TraceToWindowCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TraceToWindowCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.TraceToWindowCheckBox.Name = "TraceToWindowCheckBox"
        Me.TraceToWindowCheckBox.Size = New System.Drawing.Size(176, 24)
        Me.TraceToWindowCheckBox.TabIndex = 0
        Me.TraceToWindowCheckBox.Text = "Open Trace window on exit"
        '
        'StopAllTracesButton
        '
        Me.StopAllTracesButton.Location = New System.Drawing.Point(384, 16)
        Me.StopAllTracesButton.Name = "StopAllTracesButton"
        Me.StopAllTracesButton.TabIndex = 1
        Me.StopAllTracesButton.Text = "Stop All"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.TraceDetailListBox)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(472, 112)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Log Level"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(376, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 80)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "The higher the level, the greater the detail of log messages."
        '
        'TraceDetailListBox
        '
        Me.TraceDetailListBox.Location = New System.Drawing.Point(8, 24)
        Me.TraceDetailListBox.Name = "TraceDetailListBox"
        Me.TraceDetailListBox.Size = New System.Drawing.Size(360, 82)
        Me.TraceDetailListBox.TabIndex = 0
        '
        'FormOKButton
        '
        Me.FormOKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormOKButton.Location = New System.Drawing.Point(304, 272)
        Me.FormOKButton.Name = "FormOKButton"
        Me.FormOKButton.TabIndex = 3
        Me.FormOKButton.Text = "OK"
        '
        'FormCancelButton
        '
        Me.FormCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FormCancelButton.Location = New System.Drawing.Point(392, 272)
        Me.FormCancelButton.Name = "FormCancelButton"
        Me.FormCancelButton.TabIndex = 4
        Me.FormCancelButton.Text = "Cancel"
        '
        'TraceSettingsForm
        '
        Me.AcceptButton = Me.FormOKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.FormCancelButton
        Me.ClientSize = New System.Drawing.Size(490, 303)
        Me.Controls.Add(Me.FormCancelButton)
        Me.Controls.Add(Me.FormOKButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(496, 328)
        Me.MinimumSize = New System.Drawing.Size(496, 328)
        Me.Name = "TraceSettingsForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Trace Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
