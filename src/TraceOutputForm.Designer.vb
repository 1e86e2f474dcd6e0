Partial Public Class TraceOutputForm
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

    Friend WithEvents TraceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TraceContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents CopyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ClearMenuItem As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TraceTextBox = New System.Windows.Forms.TextBox
        Me.TraceContextMenu = New System.Windows.Forms.ContextMenu
        Me.CopyMenuItem = New System.Windows.Forms.MenuItem
        Me.ClearMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'TraceTextBox
        '
        Me.TraceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TraceTextBox.ContextMenu = Me.TraceContextMenu
        Me.TraceTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TraceTextBox.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.TraceTextBox.HideSelection = False
        Me.TraceTextBox.Location = New System.Drawing.Point(0, 0)
        Me.TraceTextBox.MaxLength = 0
        Me.TraceTextBox.Multiline = True
        Me.TraceTextBox.Name = "TraceTextBox"
        Me.TraceTextBox.ReadOnly = True
        Me.TraceTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TraceTextBox.Size = New System.Drawing.Size(592, 273)
        Me.TraceTextBox.TabIndex = 0
        Me.TraceTextBox.WordWrap = False
        '
        'TraceContextMenu
        '
        Me.TraceContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CopyMenuItem, Me.ClearMenuItem})
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Index = 0
        Me.CopyMenuItem.Text = "&Copy All"
        '
        'ClearMenuItem
        '
        Me.ClearMenuItem.Index = 1
        Me.ClearMenuItem.Text = "C&lear"
        '
        'TraceOutputForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 273)
        Me.Controls.Add(Me.TraceTextBox)
        Me.Name = "TraceOutputForm"
        Me.ShowInTaskbar = True
        Me.Text = "Trace"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
