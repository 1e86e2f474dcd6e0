Partial Class DataSourceTemplateForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ConnectionsListView As System.Windows.Forms.ListView
    Friend WithEvents FormCancelButton As System.Windows.Forms.Button
    Friend WithEvents FormOKButton As System.Windows.Forms.Button
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourceTemplateForm))
		Me.ConnectionsListView = New System.Windows.Forms.ListView()
		Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
		Me.FormCancelButton = New System.Windows.Forms.Button()
		Me.FormOKButton = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'ConnectionsListView
		'
		Me.ConnectionsListView.Anchor = ((CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)))
		Me.ConnectionsListView.LargeImageList = Me.LargeImageList
		Me.ConnectionsListView.Location = New System.Drawing.Point(0, 32)
		Me.ConnectionsListView.MultiSelect = False
		Me.ConnectionsListView.Name = "ConnectionsListView"
		Me.ConnectionsListView.Size = New System.Drawing.Size(504, 218)
		Me.ConnectionsListView.TabIndex = 0
		Me.ConnectionsListView.UseCompatibleStateImageBehavior = False
		'
		'LargeImageList
		'
		Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
		Me.LargeImageList.Images.SetKeyName(0, "")
		Me.LargeImageList.Images.SetKeyName(1, "")
		Me.LargeImageList.Images.SetKeyName(2, "")
		Me.LargeImageList.Images.SetKeyName(3, "")
		Me.LargeImageList.Images.SetKeyName(4, "")
		'
		'FormCancelButton
		'
		Me.FormCancelButton.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.FormCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.FormCancelButton.Location = New System.Drawing.Point(424, 256)
		Me.FormCancelButton.Name = "FormCancelButton"
		Me.FormCancelButton.Size = New System.Drawing.Size(75, 23)
		Me.FormCancelButton.TabIndex = 1
		Me.FormCancelButton.Text = "Cancel"
		'
		'FormOKButton
		'
		Me.FormOKButton.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.FormOKButton.Location = New System.Drawing.Point(344, 256)
		Me.FormOKButton.Name = "FormOKButton"
		Me.FormOKButton.Size = New System.Drawing.Size(75, 23)
		Me.FormOKButton.TabIndex = 2
		Me.FormOKButton.Text = "OK"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(26, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(200, 23)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Select a new data source type:"
		'
		'Label2
		'
		Me.Label2.Image = My.Resources.Resources.data_new
		Me.Label2.Location = New System.Drawing.Point(-3, 5)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(24, 24)
		Me.Label2.TabIndex = 4
		'
		'Label3
		'
		Me.Label3.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.Label3.Location = New System.Drawing.Point(-3, 256)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(200, 23)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Press OK to configure"
		'
		'DataSourceTemplateForm
		'
		Me.AcceptButton = Me.FormOKButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.FormCancelButton
		Me.ClientSize = New System.Drawing.Size(504, 285)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.FormOKButton)
		Me.Controls.Add(Me.FormCancelButton)
		Me.Controls.Add(Me.ConnectionsListView)
		Me.MinimumSize = New System.Drawing.Size(180, 175)
		Me.Name = "DataSourceTemplateForm"
		Me.Text = "New Data Source"
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
