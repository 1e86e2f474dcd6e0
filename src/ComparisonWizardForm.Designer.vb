<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComparisonWizardForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList32 As System.Windows.Forms.ImageList
    Friend WithEvents ReExecuteCmdLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DiffTwoExistingPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DiffTwoExistingLinkLabel As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComparisonWizardForm))
        Me.ReExecuteCmdLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ImageList32 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DiffTwoExistingPanel = New System.Windows.Forms.Panel
        Me.DiffTwoExistingLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.DiffTwoExistingPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReExecuteCmdLinkLabel
        '
        Me.ReExecuteCmdLinkLabel.Location = New System.Drawing.Point(56, 16)
        Me.ReExecuteCmdLinkLabel.Name = "ReExecuteCmdLinkLabel"
        Me.ReExecuteCmdLinkLabel.Size = New System.Drawing.Size(296, 32)
        Me.ReExecuteCmdLinkLabel.TabIndex = 0
        Me.ReExecuteCmdLinkLabel.TabStop = True
        Me.ReExecuteCmdLinkLabel.Text = "Re-execute each command and show me what has changed"
        '
        'Label1
        '
        Me.Label1.ImageIndex = 0
        Me.Label1.ImageList = Me.ImageList32
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 32)
        Me.Label1.TabIndex = 1
        '
        'ImageList32
        '
        Me.ImageList32.ImageStream = CType(resources.GetObject("ImageList32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList32.Images.SetKeyName(0, "")
        Me.ImageList32.Images.SetKeyName(1, "")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ReExecuteCmdLinkLabel)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(8, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(368, 56)
        Me.Panel1.TabIndex = 2
        '
        'DiffTwoExistingPanel
        '
        Me.DiffTwoExistingPanel.Controls.Add(Me.DiffTwoExistingLinkLabel)
        Me.DiffTwoExistingPanel.Controls.Add(Me.Label2)
        Me.DiffTwoExistingPanel.Location = New System.Drawing.Point(8, 8)
        Me.DiffTwoExistingPanel.Name = "DiffTwoExistingPanel"
        Me.DiffTwoExistingPanel.Size = New System.Drawing.Size(368, 48)
        Me.DiffTwoExistingPanel.TabIndex = 3
        '
        'DiffTwoExistingLinkLabel
        '
        Me.DiffTwoExistingLinkLabel.Location = New System.Drawing.Point(56, 16)
        Me.DiffTwoExistingLinkLabel.Name = "DiffTwoExistingLinkLabel"
        Me.DiffTwoExistingLinkLabel.Size = New System.Drawing.Size(296, 24)
        Me.DiffTwoExistingLinkLabel.TabIndex = 0
        Me.DiffTwoExistingLinkLabel.TabStop = True
        Me.DiffTwoExistingLinkLabel.Text = "Show me what is different between these results"
        '
        'Label2
        '
        Me.Label2.ImageIndex = 1
        Me.Label2.ImageList = Me.ImageList32
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 32)
        Me.Label2.TabIndex = 1
        '
        'ComparisonWizardForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 141)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DiffTwoExistingPanel)
        Me.Name = "ComparisonWizardForm"
        Me.Text = "What would you like to compare?"
        Me.Panel1.ResumeLayout(False)
        Me.DiffTwoExistingPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
