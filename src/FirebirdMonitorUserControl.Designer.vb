Partial Class FirebirdMonitorUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ChangeConnectionButton As System.Windows.Forms.Button
    Friend WithEvents ConnectionStringTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents SecondTimer As System.Windows.Forms.Timer
    Friend WithEvents RefreshButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ConnectionStringTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ChangeConnectionButton = New System.Windows.Forms.Button
        Me.PropertyGrid = New System.Windows.Forms.PropertyGrid
        Me.SecondTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ConnectionStringTextBox
        '
        Me.ConnectionStringTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectionStringTextBox.Location = New System.Drawing.Point(120, 16)
        Me.ConnectionStringTextBox.Name = "ConnectionStringTextBox"
        Me.ConnectionStringTextBox.Size = New System.Drawing.Size(248, 20)
        Me.ConnectionStringTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Connection String"
        '
        'ChangeConnectionButton
        '
        Me.ChangeConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChangeConnectionButton.Location = New System.Drawing.Point(376, 16)
        Me.ChangeConnectionButton.Name = "ChangeConnectionButton"
        Me.ChangeConnectionButton.Size = New System.Drawing.Size(75, 23)
        Me.ChangeConnectionButton.TabIndex = 2
        Me.ChangeConnectionButton.Text = "Update"
        '
        'PropertyGrid
        '
        Me.PropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGrid.HelpVisible = False
        Me.PropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid.Location = New System.Drawing.Point(8, 56)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.Size = New System.Drawing.Size(448, 216)
        Me.PropertyGrid.TabIndex = 3
        Me.PropertyGrid.ToolbarVisible = False
        '
        'SecondTimer
        '
        Me.SecondTimer.Interval = 1000
        '
        'RefreshButton
        '
        Me.RefreshButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshButton.Location = New System.Drawing.Point(384, 280)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(75, 23)
        Me.RefreshButton.TabIndex = 4
        Me.RefreshButton.Text = "Refresh"
        '
        'FirebirdMonitorUserControl
        '
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.PropertyGrid)
        Me.Controls.Add(Me.ChangeConnectionButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ConnectionStringTextBox)
        Me.Name = "FirebirdMonitorUserControl"
        Me.Size = New System.Drawing.Size(464, 312)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
