<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommonTasksControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents NewConnectionLinkLabel As System.Windows.Forms.LinkLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NewFolderLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NewGraphLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NewDiffLinkLabel As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CommonTasksControl))
        Me.NewConnectionLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.LargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NewFolderLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NewGraphLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NewDiffLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'NewConnectionLinkLabel
        '
        Me.NewConnectionLinkLabel.Location = New System.Drawing.Point(56, 40)
        Me.NewConnectionLinkLabel.Name = "NewConnectionLinkLabel"
        Me.NewConnectionLinkLabel.Size = New System.Drawing.Size(248, 23)
        Me.NewConnectionLinkLabel.TabIndex = 0
        Me.NewConnectionLinkLabel.TabStop = True
        Me.NewConnectionLinkLabel.Text = "Create a new connection"
        Me.NewConnectionLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LargeImageList
        '
        Me.LargeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.LargeImageList.ImageSize = New System.Drawing.Size(24, 24)
        Me.LargeImageList.ImageStream = CType(resources.GetObject("LargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "I would like to "
        '
        'Label2
        '
        Me.Label2.ImageIndex = 0
        Me.Label2.ImageList = Me.LargeImageList
        Me.Label2.Location = New System.Drawing.Point(24, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.ImageIndex = 1
        Me.Label3.ImageList = Me.LargeImageList
        Me.Label3.Location = New System.Drawing.Point(24, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 4
        '
        'NewFolderLinkLabel
        '
        Me.NewFolderLinkLabel.Location = New System.Drawing.Point(56, 80)
        Me.NewFolderLinkLabel.Name = "NewFolderLinkLabel"
        Me.NewFolderLinkLabel.Size = New System.Drawing.Size(248, 23)
        Me.NewFolderLinkLabel.TabIndex = 3
        Me.NewFolderLinkLabel.TabStop = True
        Me.NewFolderLinkLabel.Text = "Create a new folder"
        Me.NewFolderLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ImageIndex = 2
        Me.Label4.ImageList = Me.LargeImageList
        Me.Label4.Location = New System.Drawing.Point(24, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 24)
        Me.Label4.TabIndex = 6
        '
        'NewGraphLinkLabel
        '
        Me.NewGraphLinkLabel.Location = New System.Drawing.Point(56, 120)
        Me.NewGraphLinkLabel.Name = "NewGraphLinkLabel"
        Me.NewGraphLinkLabel.Size = New System.Drawing.Size(248, 23)
        Me.NewGraphLinkLabel.TabIndex = 5
        Me.NewGraphLinkLabel.TabStop = True
        Me.NewGraphLinkLabel.Text = "Create a new graph"
        Me.NewGraphLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.ImageIndex = 3
        Me.Label5.ImageList = Me.LargeImageList
        Me.Label5.Location = New System.Drawing.Point(24, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 24)
        Me.Label5.TabIndex = 8
        '
        'NewDiffLinkLabel
        '
        Me.NewDiffLinkLabel.Location = New System.Drawing.Point(56, 160)
        Me.NewDiffLinkLabel.Name = "NewDiffLinkLabel"
        Me.NewDiffLinkLabel.Size = New System.Drawing.Size(248, 23)
        Me.NewDiffLinkLabel.TabIndex = 7
        Me.NewDiffLinkLabel.TabStop = True
        Me.NewDiffLinkLabel.Text = "Show differences between data"
        Me.NewDiffLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommonTasksControl
        '
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NewDiffLinkLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NewGraphLinkLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NewFolderLinkLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NewConnectionLinkLabel)
        Me.Name = "CommonTasksControl"
        Me.Size = New System.Drawing.Size(320, 208)
        Me.ResumeLayout(False)

    End Sub

End Class
