Partial Class OleExplorer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ResultsDataGrid As System.Windows.Forms.DataGrid
    Friend WithEvents SchemaRequestTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents MessagesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExecuteButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ResultsDataGrid = New System.Windows.Forms.DataGrid()
        Me.SchemaRequestTypeListBox = New System.Windows.Forms.ListBox()
        Me.ExecuteButton = New System.Windows.Forms.Button()
        Me.MessagesTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.ResultsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ResultsDataGrid
        '
        Me.ResultsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResultsDataGrid.DataMember = ""
        Me.ResultsDataGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultsDataGrid.Location = New System.Drawing.Point(136, 8)
        Me.ResultsDataGrid.Name = "ResultsDataGrid"
        Me.ResultsDataGrid.Size = New System.Drawing.Size(424, 344)
        Me.ResultsDataGrid.TabIndex = 0
        '
        'SchemaRequestTypeListBox
        '
        Me.SchemaRequestTypeListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SchemaRequestTypeListBox.Location = New System.Drawing.Point(8, 8)
        Me.SchemaRequestTypeListBox.Name = "SchemaRequestTypeListBox"
        Me.SchemaRequestTypeListBox.Size = New System.Drawing.Size(120, 342)
        Me.SchemaRequestTypeListBox.TabIndex = 1
        '
        'ExecuteButton
        '
        Me.ExecuteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExecuteButton.Location = New System.Drawing.Point(32, 360)
        Me.ExecuteButton.Name = "ExecuteButton"
        Me.ExecuteButton.Size = New System.Drawing.Size(80, 24)
        Me.ExecuteButton.TabIndex = 2
        Me.ExecuteButton.Text = "Execute"
        '
        'MessagesTextBox
        '
        Me.MessagesTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessagesTextBox.Location = New System.Drawing.Point(200, 360)
        Me.MessagesTextBox.Name = "MessagesTextBox"
        Me.MessagesTextBox.ReadOnly = True
        Me.MessagesTextBox.Size = New System.Drawing.Size(360, 20)
        Me.MessagesTextBox.TabIndex = 3
        Me.MessagesTextBox.Text = ""
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(136, 360)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Messages"
        '
        'OleExplorer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(568, 389)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MessagesTextBox)
        Me.Controls.Add(Me.ExecuteButton)
        Me.Controls.Add(Me.SchemaRequestTypeListBox)
        Me.Controls.Add(Me.ResultsDataGrid)
        Me.Name = "OleExplorer"
        Me.Text = "Ole Explorer"
        CType(Me.ResultsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
