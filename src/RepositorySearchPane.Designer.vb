<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositorySearchPane
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepositorySearchPane))
        Me.SearchStringRichTextBox = New System.Windows.Forms.RichTextBox
        Me.SearchButton = New System.Windows.Forms.Button
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.SearchLastHourLinkLabel = New System.Windows.Forms.LinkLabel
        Me.SearchMonthCalendar = New System.Windows.Forms.MonthCalendar
        Me.SearchThisWeekLinkLabel = New System.Windows.Forms.LinkLabel
        Me.SearchAssumeMeCheckBox = New System.Windows.Forms.CheckBox
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.EditColumnsLabel = New System.Windows.Forms.Label
        Me.MainToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel
        Me.HistoryListBox = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.SearchesPanel = New System.Windows.Forms.Panel
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.WorkbookFolderControl = New RepositoryFolderControl
        Me.SearchesPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SearchStringRichTextBox
        '
        Me.SearchStringRichTextBox.AllowDrop = True
        Me.SearchStringRichTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchStringRichTextBox.Location = New System.Drawing.Point(31, 3)
        Me.SearchStringRichTextBox.Multiline = False
        Me.SearchStringRichTextBox.Name = "SearchStringRichTextBox"
        Me.SearchStringRichTextBox.Size = New System.Drawing.Size(297, 24)
        Me.SearchStringRichTextBox.TabIndex = 0
        Me.SearchStringRichTextBox.Text = "today"
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.Location = New System.Drawing.Point(336, 3)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(75, 23)
        Me.SearchButton.TabIndex = 1
        Me.SearchButton.Text = "Search"
        '
        'ImageList16
        '
        Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16.Images.SetKeyName(0, "")
        Me.ImageList16.Images.SetKeyName(1, "")
        '
        'Label1
        '
        Me.Label1.ImageIndex = 0
        Me.Label1.ImageList = Me.ImageList16
        Me.Label1.Location = New System.Drawing.Point(7, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 8
        '
        'SearchLastHourLinkLabel
        '
        Me.SearchLastHourLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchLastHourLinkLabel.Location = New System.Drawing.Point(336, 35)
        Me.SearchLastHourLinkLabel.Name = "SearchLastHourLinkLabel"
        Me.SearchLastHourLinkLabel.Size = New System.Drawing.Size(72, 23)
        Me.SearchLastHourLinkLabel.TabIndex = 11
        Me.SearchLastHourLinkLabel.TabStop = True
        Me.SearchLastHourLinkLabel.Text = "Last hour"
        '
        'SearchMonthCalendar
        '
        Me.SearchMonthCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.SearchMonthCalendar.Dock = System.Windows.Forms.DockStyle.Left
        Me.SearchMonthCalendar.Location = New System.Drawing.Point(0, 0)
        Me.SearchMonthCalendar.MaxSelectionCount = 31
        Me.SearchMonthCalendar.Name = "SearchMonthCalendar"
        Me.SearchMonthCalendar.TabIndex = 12
        '
        'SearchThisWeekLinkLabel
        '
        Me.SearchThisWeekLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchThisWeekLinkLabel.Location = New System.Drawing.Point(336, 59)
        Me.SearchThisWeekLinkLabel.Name = "SearchThisWeekLinkLabel"
        Me.SearchThisWeekLinkLabel.Size = New System.Drawing.Size(78, 23)
        Me.SearchThisWeekLinkLabel.TabIndex = 16
        Me.SearchThisWeekLinkLabel.TabStop = True
        Me.SearchThisWeekLinkLabel.Text = "This week"
        '
        'SearchAssumeMeCheckBox
        '
        Me.SearchAssumeMeCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchAssumeMeCheckBox.Checked = True
        Me.SearchAssumeMeCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SearchAssumeMeCheckBox.Location = New System.Drawing.Point(336, 131)
        Me.SearchAssumeMeCheckBox.Name = "SearchAssumeMeCheckBox"
        Me.SearchAssumeMeCheckBox.Size = New System.Drawing.Size(78, 24)
        Me.SearchAssumeMeCheckBox.TabIndex = 17
        Me.SearchAssumeMeCheckBox.Text = "Me only"
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        '
        'EditColumnsLabel
        '
        Me.EditColumnsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditColumnsLabel.ImageIndex = 0
        Me.EditColumnsLabel.ImageList = Me.ImageList24
        Me.EditColumnsLabel.Location = New System.Drawing.Point(3, 132)
        Me.EditColumnsLabel.Name = "EditColumnsLabel"
        Me.EditColumnsLabel.Size = New System.Drawing.Size(24, 24)
        Me.EditColumnsLabel.TabIndex = 20
        '
        'LinkLabel6
        '
        Me.LinkLabel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel6.Location = New System.Drawing.Point(336, 83)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(78, 23)
        Me.LinkLabel6.TabIndex = 26
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "Last week"
        '
        'HistoryListBox
        '
        Me.HistoryListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistoryListBox.Location = New System.Drawing.Point(31, 35)
        Me.HistoryListBox.Name = "HistoryListBox"
        Me.HistoryListBox.Size = New System.Drawing.Size(297, 121)
        Me.HistoryListBox.TabIndex = 27
        '
        'Label2
        '
        Me.Label2.ImageIndex = 1
        Me.Label2.ImageList = Me.ImageList16
        Me.Label2.Location = New System.Drawing.Point(7, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 28
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.Location = New System.Drawing.Point(336, 107)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(78, 23)
        Me.LinkLabel1.TabIndex = 29
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "This month"
        '
        'SearchesPanel
        '
        Me.SearchesPanel.Controls.Add(Me.SearchStringRichTextBox)
        Me.SearchesPanel.Controls.Add(Me.LinkLabel1)
        Me.SearchesPanel.Controls.Add(Me.SearchButton)
        Me.SearchesPanel.Controls.Add(Me.Label2)
        Me.SearchesPanel.Controls.Add(Me.Label1)
        Me.SearchesPanel.Controls.Add(Me.HistoryListBox)
        Me.SearchesPanel.Controls.Add(Me.SearchLastHourLinkLabel)
        Me.SearchesPanel.Controls.Add(Me.LinkLabel6)
        Me.SearchesPanel.Controls.Add(Me.SearchThisWeekLinkLabel)
        Me.SearchesPanel.Controls.Add(Me.EditColumnsLabel)
        Me.SearchesPanel.Controls.Add(Me.SearchAssumeMeCheckBox)
        Me.SearchesPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchesPanel.Location = New System.Drawing.Point(178, 0)
        Me.SearchesPanel.Name = "SearchesPanel"
        Me.SearchesPanel.Size = New System.Drawing.Size(414, 163)
        Me.SearchesPanel.TabIndex = 30
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.SearchesPanel)
        Me.TopPanel.Controls.Add(Me.SearchMonthCalendar)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(592, 163)
        Me.TopPanel.TabIndex = 31
        '
        'WorkbookFolderControl
        '
        Me.WorkbookFolderControl.AllowEdits = False
        Me.WorkbookFolderControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorkbookFolderControl.Folder = Nothing
        Me.WorkbookFolderControl.FolderGenerator = Nothing
        Me.WorkbookFolderControl.Location = New System.Drawing.Point(0, 229)
        Me.WorkbookFolderControl.Name = "WorkbookFolderControl"
        Me.WorkbookFolderControl.PropertiesPanelVisible = False
        Me.WorkbookFolderControl.Size = New System.Drawing.Size(589, 219)
        Me.WorkbookFolderControl.State = Nothing
        Me.WorkbookFolderControl.StatusBarVisible = False
        Me.WorkbookFolderControl.TabIndex = 3
        Me.WorkbookFolderControl.ToolBarVisible = False
        '
        'RepositorySearchPane
        '
        Me.Controls.Add(Me.WorkbookFolderControl)
        Me.Controls.Add(Me.TopPanel)
        Me.Name = "RepositorySearchPane"
        Me.Size = New System.Drawing.Size(592, 448)
        Me.SearchesPanel.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SearchStringRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SearchThisWeekLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SearchAssumeMeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SearchMonthCalendar As System.Windows.Forms.MonthCalendar
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents EditColumnsLabel As System.Windows.Forms.Label
    Friend WithEvents MainToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SearchLastHourLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents WorkbookFolderControl As RepositoryFolderControl
    Friend WithEvents HistoryListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SearchesPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
