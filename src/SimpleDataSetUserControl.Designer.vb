<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleDataSetUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.GridContextMenu = New System.Windows.Forms.ContextMenu
        Me.RowCountStatusBar = New System.Windows.Forms.StatusBar
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AllowUpdate = False
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Location = New System.Drawing.Point(0, 0)
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(464, 290)
        Me.Grid.TabIndex = 0
        '
        'RowCountStatusBar
        '
        Me.RowCountStatusBar.Location = New System.Drawing.Point(0, 290)
        Me.RowCountStatusBar.Name = "RowCountStatusBar"
        Me.RowCountStatusBar.Size = New System.Drawing.Size(464, 22)
        Me.RowCountStatusBar.SizingGrip = False
        Me.RowCountStatusBar.TabIndex = 1
        '
        'SimpleDataSetUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.RowCountStatusBar)
        Me.Name = "SimpleDataSetUserControl"
        Me.Size = New System.Drawing.Size(464, 312)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents RowCountStatusBar As System.Windows.Forms.StatusBar

End Class
