<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ADOMetadataBrowser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Grid = New System.Windows.Forms.DataGridView
        Me.MetaDataListBox = New System.Windows.Forms.ListBox
        Me.DriverTypeComboBox = New System.Windows.Forms.ComboBox
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid.Location = New System.Drawing.Point(192, 0)
        Me.Grid.Name = "Grid"
        Me.Grid.ReadOnly = True
        Me.Grid.Size = New System.Drawing.Size(567, 429)
        Me.Grid.TabIndex = 0
        '
        'MetaDataListBox
        '
        Me.MetaDataListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MetaDataListBox.FormattingEnabled = True
        Me.MetaDataListBox.Location = New System.Drawing.Point(0, 32)
        Me.MetaDataListBox.Name = "MetaDataListBox"
        Me.MetaDataListBox.Size = New System.Drawing.Size(184, 394)
        Me.MetaDataListBox.TabIndex = 1
        '
        'DriverTypeComboBox
        '
        Me.DriverTypeComboBox.FormattingEnabled = True
        Me.DriverTypeComboBox.Location = New System.Drawing.Point(0, 8)
        Me.DriverTypeComboBox.Name = "DriverTypeComboBox"
        Me.DriverTypeComboBox.Size = New System.Drawing.Size(184, 21)
        Me.DriverTypeComboBox.TabIndex = 2
        '
        'ADOMetadataBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 429)
        Me.Controls.Add(Me.DriverTypeComboBox)
        Me.Controls.Add(Me.MetaDataListBox)
        Me.Controls.Add(Me.Grid)
        Me.Name = "ADOMetadataBrowser"
        Me.Text = "ADOMetadataBrowser"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents MetaDataListBox As System.Windows.Forms.ListBox
    Friend WithEvents DriverTypeComboBox As System.Windows.Forms.ComboBox
End Class
