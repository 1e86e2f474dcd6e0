Partial Public Class AnnotationsUserControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents MainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents SaveToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CutToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents InsertTextToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents CopyToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents PasteToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents UndoToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents RedoToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenToolBarButton As System.Windows.Forms.ToolBarButton

    Public WithEvents RichTextBox As System.Windows.Forms.RichTextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnnotationsUserControl))
        Me.RichTextBox = New System.Windows.Forms.RichTextBox
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainToolBar = New System.Windows.Forms.ToolBar
        Me.OpenToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.InsertTextToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.SaveToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.CutToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.CopyToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.PasteToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.UndoToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.RedoToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'RichTextBox
        '
        Me.RichTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox.Location = New System.Drawing.Point(8, 56)
        Me.RichTextBox.Name = "RichTextBox"
        Me.RichTextBox.Size = New System.Drawing.Size(536, 344)
        Me.RichTextBox.TabIndex = 0
        Me.RichTextBox.Text = ""
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        Me.ImageList24.Images.SetKeyName(2, "")
        Me.ImageList24.Images.SetKeyName(3, "")
        Me.ImageList24.Images.SetKeyName(4, "")
        Me.ImageList24.Images.SetKeyName(5, "")
        Me.ImageList24.Images.SetKeyName(6, "")
        Me.ImageList24.Images.SetKeyName(7, "")
        Me.ImageList24.Images.SetKeyName(8, "")
        '
        'MainToolBar
        '
        Me.MainToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.OpenToolBarButton, Me.InsertTextToolBarButton, Me.SaveToolBarButton, Me.ToolBarButton2, Me.CutToolBarButton, Me.CopyToolBarButton, Me.PasteToolBarButton, Me.ToolBarButton1, Me.UndoToolBarButton, Me.RedoToolBarButton})
        Me.MainToolBar.ButtonSize = New System.Drawing.Size(24, 24)
        Me.MainToolBar.Divider = False
        Me.MainToolBar.DropDownArrows = True
        Me.MainToolBar.ImageList = Me.ImageList24
        Me.MainToolBar.Location = New System.Drawing.Point(0, 0)
        Me.MainToolBar.Name = "MainToolBar"
        Me.MainToolBar.ShowToolTips = True
        Me.MainToolBar.Size = New System.Drawing.Size(552, 34)
        Me.MainToolBar.TabIndex = 1
        '
        'OpenToolBarButton
        '
        Me.OpenToolBarButton.ImageIndex = 0
        Me.OpenToolBarButton.Name = "OpenToolBarButton"
        Me.OpenToolBarButton.ToolTipText = "Open"
        '
        'InsertTextToolBarButton
        '
        Me.InsertTextToolBarButton.ImageIndex = 1
        Me.InsertTextToolBarButton.Name = "InsertTextToolBarButton"
        Me.InsertTextToolBarButton.Visible = False
        '
        'SaveToolBarButton
        '
        Me.SaveToolBarButton.ImageIndex = 2
        Me.SaveToolBarButton.Name = "SaveToolBarButton"
        Me.SaveToolBarButton.ToolTipText = "Save"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CutToolBarButton
        '
        Me.CutToolBarButton.ImageIndex = 3
        Me.CutToolBarButton.Name = "CutToolBarButton"
        Me.CutToolBarButton.ToolTipText = "Cut"
        '
        'CopyToolBarButton
        '
        Me.CopyToolBarButton.ImageIndex = 4
        Me.CopyToolBarButton.Name = "CopyToolBarButton"
        Me.CopyToolBarButton.ToolTipText = "Copy"
        '
        'PasteToolBarButton
        '
        Me.PasteToolBarButton.ImageIndex = 5
        Me.PasteToolBarButton.Name = "PasteToolBarButton"
        Me.PasteToolBarButton.ToolTipText = "Paste"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'UndoToolBarButton
        '
        Me.UndoToolBarButton.ImageIndex = 7
        Me.UndoToolBarButton.Name = "UndoToolBarButton"
        Me.UndoToolBarButton.ToolTipText = "Undo"
        '
        'RedoToolBarButton
        '
        Me.RedoToolBarButton.ImageIndex = 8
        Me.RedoToolBarButton.Name = "RedoToolBarButton"
        Me.RedoToolBarButton.ToolTipText = "Redo"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "(*.rtf)|*.rtf|(*.txt)|*.txt "
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "(*.txt)|*.txt"
        '
        'AnnotationsUserControl
        '
        Me.Controls.Add(Me.MainToolBar)
        Me.Controls.Add(Me.RichTextBox)
        Me.Name = "AnnotationsUserControl"
        Me.Size = New System.Drawing.Size(552, 408)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
