Partial Public Class RepositoryCachePropetiesForm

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

    Friend WithEvents CachePropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents FlushCacheButton As System.Windows.Forms.Button
    Friend WithEvents FormCloseButton As System.Windows.Forms.Button
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents GCButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CachePropertyGrid = New System.Windows.Forms.PropertyGrid
        Me.FlushCacheButton = New System.Windows.Forms.Button
        Me.FormCloseButton = New System.Windows.Forms.Button
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.GCButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CachePropertyGrid
        '
        Me.CachePropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CachePropertyGrid.CommandsVisibleIfAvailable = True
        Me.CachePropertyGrid.HelpVisible = False
        Me.CachePropertyGrid.LargeButtons = False
        Me.CachePropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.CachePropertyGrid.Location = New System.Drawing.Point(8, 8)
        Me.CachePropertyGrid.Name = "CachePropertyGrid"
        Me.CachePropertyGrid.Size = New System.Drawing.Size(440, 224)
        Me.CachePropertyGrid.TabIndex = 0
        Me.CachePropertyGrid.Text = "PropertyGrid1"
        Me.CachePropertyGrid.ToolbarVisible = False
        Me.CachePropertyGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.CachePropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'FlushCacheButton
        '
        Me.FlushCacheButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlushCacheButton.Location = New System.Drawing.Point(88, 248)
        Me.FlushCacheButton.Name = "FlushCacheButton"
        Me.FlushCacheButton.TabIndex = 1
        Me.FlushCacheButton.Text = "Flush"
        '
        'FormCloseButton
        '
        Me.FormCloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormCloseButton.Location = New System.Drawing.Point(376, 248)
        Me.FormCloseButton.Name = "FormCloseButton"
        Me.FormCloseButton.TabIndex = 2
        Me.FormCloseButton.Text = "Close"
        '
        'RefreshButton
        '
        Me.RefreshButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RefreshButton.Location = New System.Drawing.Point(8, 248)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.TabIndex = 3
        Me.RefreshButton.Text = "Refresh"
        '
        'GCButton
        '
        Me.GCButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GCButton.Location = New System.Drawing.Point(168, 248)
        Me.GCButton.Name = "GCButton"
        Me.GCButton.TabIndex = 4
        Me.GCButton.Text = "GC"
        '
        'RepositoryCachePropetiesForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 285)
        Me.Controls.Add(Me.GCButton)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.FormCloseButton)
        Me.Controls.Add(Me.FlushCacheButton)
        Me.Controls.Add(Me.CachePropertyGrid)
        Me.Name = "RepositoryCachePropetiesForm"
        Me.Text = "Cache Status"
        Me.ResumeLayout(False)

    End Sub

End Class
