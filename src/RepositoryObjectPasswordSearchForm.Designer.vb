<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryObjectPasswordSearchForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositoryObjectPasswordSearchForm))
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ShowSourceObjectsButton = New System.Windows.Forms.Button
        Me.SourcePassphraseListView = New System.Windows.Forms.ListView
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LargeImageList
        '
        Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeImageList.Images.SetKeyName(0, "")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 23)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Find all objects encrypted with this passphrase"
        '
        'Label2
        '
        Me.Label2.ImageIndex = 0
        Me.Label2.ImageList = Me.LargeImageList
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 28
        '
        'ShowSourceObjectsButton
        '
        Me.ShowSourceObjectsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShowSourceObjectsButton.Location = New System.Drawing.Point(301, 274)
        Me.ShowSourceObjectsButton.Name = "ShowSourceObjectsButton"
        Me.ShowSourceObjectsButton.Size = New System.Drawing.Size(75, 23)
        Me.ShowSourceObjectsButton.TabIndex = 29
        Me.ShowSourceObjectsButton.Text = "Show..."
        '
        'SourcePassphraseListView
        '
        Me.SourcePassphraseListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SourcePassphraseListView.FullRowSelect = True
        Me.SourcePassphraseListView.HideSelection = False
        Me.SourcePassphraseListView.Location = New System.Drawing.Point(0, 32)
        Me.SourcePassphraseListView.Name = "SourcePassphraseListView"
        Me.SourcePassphraseListView.Size = New System.Drawing.Size(461, 234)
        Me.SourcePassphraseListView.TabIndex = 30
        Me.SourcePassphraseListView.UseCompatibleStateImageBehavior = False
        Me.SourcePassphraseListView.View = System.Windows.Forms.View.Details
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(381, 274)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 32
        Me.CloseButton.Text = "Close"
        '
        'RepositoryObjectPasswordSearchForm
        '
        Me.AcceptButton = Me.ShowSourceObjectsButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(464, 301)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ShowSourceObjectsButton)
        Me.Controls.Add(Me.SourcePassphraseListView)
        Me.Name = "RepositoryObjectPasswordSearchForm"
        Me.Text = "Find objects using passphrase"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ShowSourceObjectsButton As System.Windows.Forms.Button
    Friend WithEvents SourcePassphraseListView As System.Windows.Forms.ListView
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
