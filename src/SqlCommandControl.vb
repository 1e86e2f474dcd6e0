' A user control for editing, running and browsing a session of SQL text commands, with the
' results shown in a grid or the error text shown in an overlapping box. Every displayed command
' is set through DisplayedCommand, whose setter suspends the old command's filter controller,
' repopulates the form and resumes the new one. execute copies the editor text into the command
' and runs Execute and Persist on a worker thread. threadFinished then re-enables the controls and
' displays that command. Unexecuted edits and cursor positions are cached per command Identifier,
' so Back and Forward navigation through the session keeps them.
Imports C1.Win.C1TrueDBGrid
Imports CitrusWindowsControlLib

Partial Public Class SqlCommandControl
    Implements IRowSelected
    Implements IHighlightRows
    Implements IVisualPropertyMemento

    ''' <summary>
    ''' Created in Load, so execute must not run before Load. It disables the enabled controls
    ''' during a run, and ReEnableDisableControls restores them in threadFinished or when execute
    ''' fails.
    ''' </summary>
    Private _fh As FormHelper
    ''' <summary>
    ''' Holds the view-blob submenu added for the current command. It is removed before a new one is
    ''' added, so the context menu keeps at most one.
    ''' </summary>
    Private _blobMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Written by execute and read by threadFinished. False means the displayed command itself was
    ''' run, so its existing filter controller is refreshed afterwards.
    ''' </summary>
    Private _executeThreadCloned As Boolean

    ''' <summary>
    ''' Both caches are keyed by command Identifier. The presence of a text entry is the only thing
    ''' that marks a command as modified, and an entry exists only while the editor text differs
    ''' from the stored CommandText.
    ''' </summary>
    Private _modifiedCommandTextCache As New Dictionary(Of String, String)
    Private _modifiedCommandCursorPosCache As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Records the selection when a drag starts inside the command box, so that a drop back into
    ''' the same box moves the text instead of copying it.
    ''' </summary>
    Private Class RichTextBoxDragHelper
        Public Start, Length As Integer
        Public RTFBox As RichTextBox
        Public Sub New(ByVal rtfb As RichTextBox)
            Me.RTFBox = rtfb
            Me.Start = rtfb.SelectionStart
            Me.Length = rtfb.SelectionLength
        End Sub
        ''' <summary>
        ''' Example: Start=10, Length=5, dropped at i=2: the text is inserted at 2, the source
        ''' shifts to 15, 15..20 is deleted, and the caret stays at 2. Dropped at i=30: the text is
        ''' inserted at 30, 10..15 is deleted, and the caret becomes 25, where the dropped text now
        ''' begins.
        ''' </summary>
        Public Sub DropText(ByVal rtfb As RichTextBox, ByVal text As String)
            Dim i As Integer = rtfb.SelectionStart
            ' A drop inside the dragged selection does nothing.
            If i >= Start AndAlso i < Start + Length Then Exit Sub
            rtfb.SelectedText = text
            ' An insertion before the source pushes the source right. An insertion after it leaves
            ' the source in place but moves the drop point left once the source is deleted.
            If i <= Start Then
                Start += text.Length
            Else : i -= text.Length
            End If
            rtfb.Select(Start, text.Length)
            rtfb.SelectedText = ""
            rtfb.SelectionStart = i
        End Sub
    End Class
    ''' <summary>
    ''' Non-Nothing only while DoDragDrop is running in MouseDown, which lets DragDrop tell an
    ''' internal move from an external drop.
    ''' </summary>
    Private _commandRichTextBoxDrag As RichTextBoxDragHelper

    ''' <summary>
    ''' One RuleTreeGridController per command Identifier, created lazily by FilterController(cmd)
    ''' and never removed.
    ''' </summary>
    Private FilterControllers As New Generic.Dictionary(Of String, RuleTreeGridController)

    Public Event RowsSelected As IRowSelected.RowsSelectedEventHandler Implements Replay.IRowSelected.RowsSelected
    ''' <summary>
    ''' Last memento received through State. Load applies it with PostLoadSetState once the panel
    ''' sizes exist.
    ''' </summary>
    Private _setState As SqlCommandControlVisualPropertyMemento

    Private _syntaxHighlighter As RichTextBoxSyntaxHighlighter

    ''' <summary>
    ''' Commands in navigation order. Back and Forward move by index, and execute appends clones at
    ''' the end.
    ''' </summary>
    Private ReadOnly _session As New RepositoryObjectCollection
    Private _initCmd As DataSourceTextCommand
    Private WithEvents _displayedCmd As DataSourceTextCommand
    ''' <summary>
    ''' StateChanging fires, with the displayed command as old and cmd as new, only when the session
    ''' already holds a command. The first command added in Load raises nothing.
    ''' </summary>
    Private Sub addCommandToSession(ByVal cmd As DataSourceTextCommand)
        If _session.Count > 0 Then
            RaiseIVisualPropertyMementoChangeArgs(DisplayedCommand, cmd)
        End If
        _session.Add(cmd)
    End Sub
    ''' <summary>
    ''' The setter calls BeforeChangeDisplayedCommand only when an old command exists, so the very
    ''' first assignment skips the suspend.
    ''' </summary>
    Private Property DisplayedCommand() As DataSourceTextCommand
        Get
            Return _displayedCmd
        End Get
        Set(ByVal Value As DataSourceTextCommand)
            If _displayedCmd IsNot Nothing Then
                Me.BeforeChangeDisplayedCommand()
            End If
            _displayedCmd = Value
            Me.AfterChangeDisplayedCommand()
        End Set
    End Property
    ''' <summary>
    ''' Runs while _displayedCmd still holds the old command, so it suspends the old command's
    ''' controller.
    ''' </summary>
    Private Sub BeforeChangeDisplayedCommand()
        FilterController.SuspendUpdates()
    End Sub

    ''' <summary>
    ''' Runs after the swap, so ResumeUpdates targets the new command's controller, which
    ''' FilterController creates on its first display.
    ''' </summary>
    Private Sub AfterChangeDisplayedCommand()
        populateForm()
        FilterController.ResumeUpdates()
        If _blobMenuItem IsNot Nothing Then
            _blobMenuItem.Parent.MenuItems.Remove(_blobMenuItem)
        End If
        _blobMenuItem = DataGridHelper.ConditionallyAddViewBlobSubMenu(Me.ResultsDataGrid, Me.ResultsDataGridContextMenu.MenuItems)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' MyClass.New guarantees InitializeComponent runs before the initial command is stored.
    ''' </summary>
    Public Sub New(ByVal cmd As DataSourceTextCommand)
        MyClass.New()
        _initCmd = cmd
    End Sub

    ''' <summary>
    ''' Starts True so that TextChanged fired while the control is built does not switch the
    ''' description item. populateCommandText sets it back to False.
    ''' </summary>
    Private IgnoreCommandTextChanged As Boolean = True

    ''' <summary>
    ''' Order matters: the highlighter exists before text is first loaded, and the command is added
    ''' to _session before being displayed, so populateNavigationButtons finds it by IndexOf. Any
    ''' exception is only logged.
    ''' </summary>
    Private Sub SqlCommandControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _fh = New FormHelper()
            AddHandler RepositoryObjectDescriptionToolStripItem.DescriptionChanged, AddressOf descriptionChanged

            DataGridHelper.SetupDefaultGrid(ResultsDataGrid)
            DataGridHelper.BuildGridDataViewSubMenu(ResultsDataGrid, ResultsDataGridContextMenu.MenuItems)
            DataGridHelper.AddNavigateNextSelection(ResultsDataGrid, Me.ResultsDataGridContextMenu.MenuItems)
            DataGridQuickStatsHelper.AddQuickStatsMenuItem(ResultsDataGrid, Me.ResultsDataGridContextMenu.MenuItems)

            ' The grid and error box share one area. populateErrorArea decides which one is in
            ' front.
            FormHelper.StackControl(ResultsDataGrid, ErrorRichTextBox)
            ResultsDataGrid.Dock = DockStyle.Fill
            ErrorRichTextBox.Dock = DockStyle.Fill

            PostLoadSetState(_setState)

            _syntaxHighlighter = New RichTextBoxSyntaxHighlighter(CommandRichTextBox)

            addCommandToSession(_initCmd)
            DisplayedCommand = _initCmd

            RowHighlightManager.Attach(DirectCast(Me, IHighlightRows), Me.ParentForm)

            ToolStripHelper.ManageExpandingToolStripItem(RepositoryObjectDescriptionToolStripItem)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try

    End Sub

    Private Sub execute()
        Try
            _fh.DisableEnabledControls(Me)
            ResultsDataGrid.DataSource = Nothing
            ErrorRichTextBox.Text = Nothing

            Dim cmd As DataSourceTextCommand = DisplayedCommand

            ' Any cached edit is dropped because the editor text is about to be written into the
            ' command itself.
            removeCachedText()

            ' A command already run (ExecutionStart not the default Date) is cloned and appended
            ' to the session, so the earlier run stays reachable through Back.
            If cmd.ExecutionStart <> Nothing Then
                cmd = DirectCast(DisplayedCommand.Clone, Replay.DataSourceTextCommand)
                addCommandToSession(cmd)
                _executeThreadCloned = True
            Else
                _executeThreadCloned = False
            End If

            Dim oldCommandText As String = DisplayedCommand.CommandText
            cmd.CommandText = CommandRichTextBox.Text
            Dim descr As String = RepositoryObjectDescriptionToolStripItem.Description
            ' A description that is blank, or still equal to the default derived from the old
            ' text, is regenerated from the new text. Any other description is kept.
            If descr Is Nothing OrElse descr.Trim = "" OrElse descr = DataSourceCommandBase.DefaultDescription(oldCommandText) Then
                cmd.Description = DataSourceCommandBase.DefaultDescription(cmd.CommandText)
            Else
                cmd.Description = descr
            End If

            ' Shared field that hands the command to executeThread and later to threadFinished.
            _executeThreadCmd = cmd
            Dim t As New System.Threading.Thread(AddressOf executeThread)
            t.Name = CommandRichTextBox.Text.Trim
            t.Start()
        Catch ex As Exception
            TraceLog.Log(ex)
            _fh.ReEnableDisableControls()
        End Try
    End Sub
    Private _executeThreadCmd As DataSourceTextCommand

    ''' <summary>
    ''' Runs on the worker thread. The Finally block hands threadFinished to the form even after a
    ''' failure, so the controls are always re-enabled.
    ''' </summary>
    Private Sub executeThread()
        Try
            _executeThreadCmd.Execute()
            _executeThreadCmd.Persist()
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            FormHelper.InvokeUnlessClosed(Me, New System.Threading.ThreadStart(AddressOf threadFinished))
        End Try
    End Sub

    ''' <summary>
    ''' Displays the run command even when it is already displayed, which repopulates the grid,
    ''' status bar and navigation buttons with the new results.
    ''' </summary>
    Private Sub threadFinished()
        Try
            _fh.ReEnableDisableControls()
            If Not _executeThreadCloned Then
                Me.FilterController(_executeThreadCmd).Refresh()
            End If
            DisplayedCommand = _executeThreadCmd
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        populateForm()
    End Sub

    ''' <summary>
    ''' A command with cached edits gets a separate description object, so description edits do not
    ''' land on the stored command.
    ''' </summary>
    Private Sub populateForm()
        If IsDisplayedCommandModified() Then
            useFakeDescriptionObject()
        Else
            RepositoryObjectDescriptionToolStripItem.Object = DisplayedCommand
        End If
        populateDescription()
        populateCommandText()
        populateErrorArea()
        populateStatusBar()
        populateNavigationButtons()
        populateResultToolbarButtons()
        CommandRichTextBox.Focus()
    End Sub

    ''' <summary>
    ''' The Static object is reused by every call on this instance. Only the description is copied
    ''' into it; execute later reads the item's Description.
    ''' </summary>
    Private Sub useFakeDescriptionObject()
        Try
            If DisplayedCommand Is Nothing Then Exit Sub
            Static fakeobj As New DataSourceTextCommand
            fakeobj.Description = DisplayedCommand.Description
            RepositoryObjectDescriptionToolStripItem.Object = fakeobj
        Catch ex As Exception

        End Try
    End Sub

    Private Sub descriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs)
        populateDescription()
    End Sub

    Private Sub populateDescription()
        Me.Text = DisplayedCommand.Description()
    End Sub
    Private Sub populateResultToolbarButtons()
        ' The column, filter and chart buttons need a result, so they are enabled only when Result
        ' is not Nothing.
        Dim enabled As Boolean = Not DisplayedCommand.Result Is Nothing
        Me.DisplayColsToolStripButton.Enabled = enabled
        Me.FilterToolStripButton.Enabled = enabled
        Me.ChartToolStripButton.Enabled = enabled
    End Sub

    Private Sub populateStatusBar()
        Try
            ConnectionStringTextBox.Text = DisplayedCommand.DataSource.ToString
            ' An unexecuted command has the default Date and shows a blank execution date. Any
            ' exception leaves both boxes unchanged.
            If DisplayedCommand.ExecutionStart = Nothing Then
                ExecutionDateTextBox.Text = ""
            Else
                ExecutionDateTextBox.Text = DateTimeHelper.ToLongDateTimeString(DisplayedCommand.ExecutionStart)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub populateErrorArea()
        Try
            ' VB treats Nothing as equal to "", so a Nothing ErrorText also brings the grid to the
            ' front.
            If DisplayedCommand.ErrorText = "" Then
                ErrorRichTextBox.SendToBack()
            Else
                ErrorRichTextBox.Text = DisplayedCommand.ErrorText
                ErrorRichTextBox.BringToFront()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Example: in a session of 3 commands, displaying index 0 enables only Forward, and index 2
    ''' enables only Back.
    ''' </summary>
    Private Sub populateNavigationButtons()
        Dim i As Integer = _session.IndexOf(DisplayedCommand)
        ForwardToolStripButton.Enabled = i < _session.Count - 1
        BackToolStripButton.Enabled = i > 0
    End Sub

    ''' <summary>
    ''' direction is -1 or +1. The text is cached first so edits survive the switch, and an index
    ''' out of range is swallowed, leaving the display unchanged.
    ''' </summary>
    Private Sub navigationButtonPressed(ByVal direction As Integer)
        Try
            cacheDisplayedCommandText()
            DisplayedCommand = DirectCast(_session.Item(_session.IndexOf(DisplayedCommand) + direction), Replay.DataSourceTextCommand)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cacheDisplayedCommandText()
        Try
            With DisplayedCommand
                ' Text is cached only when it differs from the stored command; otherwise any cached
                ' text is dropped. The cursor position is always cached.
                If .CommandText <> CommandRichTextBox.Text Then
                    _modifiedCommandTextCache.Item(.Identifier) = CommandRichTextBox.Text
                Else
                    _modifiedCommandTextCache.Remove(.Identifier)
                End If
                _modifiedCommandCursorPosCache.Item(.Identifier) = CommandRichTextBox.SelectionStart
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only cached text counts as modified; a cached cursor position alone does not.
    ''' </summary>
    Private Function IsDisplayedCommandModified() As Boolean
        Return _modifiedCommandTextCache.ContainsKey(DisplayedCommand.Identifier)
    End Function

    ''' <summary>
    ''' The flag is raised so that setting .Text does not trigger useFakeDescriptionObject, and the
    ''' Finally block clears it even on error. Without a cached position, the caret goes to the last
    ''' character: a length of 20 gives 19, and empty text gives 0.
    ''' </summary>
    Private Sub populateCommandText()
        IgnoreCommandTextChanged = True
        Try
            With CommandRichTextBox
                If DisplayedCommand IsNot Nothing Then
                    If IsDisplayedCommandModified() Then
                        .Text = _modifiedCommandTextCache(DisplayedCommand.Identifier)
                    Else
                        .Text = DisplayedCommand.CommandText
                    End If

                    Dim cursorPos As Integer
                    If _modifiedCommandCursorPosCache.TryGetValue(DisplayedCommand.Identifier, cursorPos) Then
                        .SelectionStart = cursorPos
                    Else
                        .SelectionStart = Math.Max(CommandRichTextBox.TextLength - 1, 0)
                    End If
                Else
                    .Text = Nothing
                End If
            End With
        Finally
            IgnoreCommandTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Only the text is removed; the cached cursor position is kept.
    ''' </summary>
    Private Sub removeCachedText()
        If _modifiedCommandTextCache.ContainsKey(DisplayedCommand.Identifier) Then
            _modifiedCommandTextCache.Remove(DisplayedCommand.Identifier)
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+V pastes only the plain-text format, so formatting from the clipboard is not brought
    ''' in. F5 runs the command like the Execute button.
    ''' </summary>
    Private Sub CommandRichTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CommandRichTextBox.KeyDown
        If e.KeyCode = Keys.V And e.Control Then
            CommandRichTextBox.Paste(DataFormats.GetFormat(DataFormats.Text))
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 Then
            execute()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A single left click on a non-empty selection starts a drag. DoDragDrop blocks until the drop
    ''' ends, so the helper stays set during DragDrop and is cleared in Finally.
    ''' </summary>
    Private Sub CommandRichTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CommandRichTextBox.MouseDown
        Try
            With CommandRichTextBox
                If e.Button = MouseButtons.Left AndAlso e.Clicks = 1 Then
                    If .SelectedText <> "" Then
                        _commandRichTextBoxDrag = New RichTextBoxDragHelper(CommandRichTextBox)
                        .DoDragDrop(.SelectedText, DragDropEffects.All)
                    End If
                End If
            End With
        Catch ex As Exception

        Finally
            _commandRichTextBoxDrag = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Metadata objects are rendered as text through the command's data source language factory,
    ''' and anything else is read as a string.
    ''' </summary>
    Private Sub CommandRichTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CommandRichTextBox.DragDrop
        Try
            Dim ado As AnsiMetaDataObject = DirectCast(e.Data.GetData(GetType(AnsiMetaDataObject)), AnsiMetaDataObject)
            Dim txt As String
            If ado IsNot Nothing Then
                txt = ado.ToString(DisplayedCommand.DataSource.LanguageFactory)
            Else
                txt = CStr(e.Data.GetData(GetType(String)))
            End If
            If _commandRichTextBoxDrag IsNot Nothing Then
                _commandRichTextBoxDrag.DropText(CommandRichTextBox, txt)
            Else
                CommandRichTextBox.SelectedText = txt
                CommandRichTextBox.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Metadata is copied and strings are moved. Any other data leaves eEffect at its default None,
    ''' which refuses the drop.
    ''' </summary>
    Private Sub CommandRichTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CommandRichTextBox.DragEnter
        Dim eEffect As DragDropEffects
        If (e.Data.GetDataPresent(GetType(AnsiMetaDataObject))) Then
            eEffect = DragDropEffects.Copy
        ElseIf (e.Data.GetDataPresent(GetType(String))) Then
            eEffect = DragDropEffects.Move
        End If
        e.Effect = eEffect
    End Sub

    Private Sub ResultsDataGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BrowseDataSource()
        Try
            EditorFormFactory.OpenDataSourceBrowser(DisplayedCommand.DataSource)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub launchFilterController()
        Try
            FilterController.LaunchDataViewFilterWindow(Me.ParentForm)
        Catch ex As Exception

        End Try
    End Sub

    Private ReadOnly Property FilterController() As RuleTreeGridController
        Get
            Return Me.FilterController(DisplayedCommand)
        End Get
    End Property
    ''' <summary>
    ''' The new controller is added before GridRebind is called, so the lookup inside GridRebind
    ''' finds it instead of creating a second one. The row count shows right away.
    ''' </summary>
    Private ReadOnly Property FilterController(ByVal cmd As DataSourceTextCommand) As RuleTreeGridController
        Get
            Dim c As RuleTreeGridController = Nothing
            If Not FilterControllers.TryGetValue(cmd.Identifier, c) Then
                c = New RuleTreeGridController(cmd, Me.ResultsDataGrid)
                AddHandler c.GridRebind, AddressOf GridRebind
                FilterControllers.Add(cmd.Identifier, c)
                GridRebind()
            End If
            Return c
        End Get
    End Property

    ''' <summary>
    ''' Always reads from the displayed command's controller, whichever controller raised
    ''' GridRebind.
    ''' </summary>
    Private Sub GridRebind()
        Try
            Me.RowCountTextBox.Text = Me.FilterController.RowCountText()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub configureResultsGridVisuals()
        resizeGridColumns()
        DataGridHelper.SetDataTableColumnCaptions(ResultsDataGrid)
        DataGridHelper.HighlightGridCells(ResultsDataGrid)
    End Sub

    ''' <summary>
    ''' Columns are auto-sized only while the Display Cols button is checked.
    ''' </summary>
    Public Sub resizeGridColumns()
        If Me.DisplayColsToolStripButton.Checked Then DataGridHelper.SetWidths(ResultsDataGrid)
    End Sub

    ''' <summary>
    ''' Marking the event handled stops the grid from showing its own error. The exception is only
    ''' logged.
    ''' </summary>
    Private Sub ResultsDataGrid_Error(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ErrorEventArgs) Handles ResultsDataGrid.Error
        TraceLog.Log(e.Exception)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The chart opens in the same MDI parent as this control's form and is given a handle to the
    ''' displayed command.
    ''' </summary>
    Private Sub launchChart()
        Try
            Dim f As New Replay.DatasetChartForm(DisplayedCommand.Repository, DisplayedCommand.CreateHandle)
            f.MdiParent = Me.ParentForm.MdiParent
            f.Show()
        Catch ex As Exception

        End Try
    End Sub

#Region " Highlight events "

    ''' <summary>
    ''' Broadcasts the selected row indices, tagged with the command Identifier, through
    ''' RowHighlightManager.
    ''' </summary>
    Private Sub Grid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles ResultsDataGrid.SelChange
        Try
            RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(DisplayedCommand.Identifier, DataGridHelper.GetSelectedDataRowIndicies(ResultsDataGrid)))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Requests tagged with another command's Identifier are ignored.
    ''' </summary>
    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements IHighlightRows.SelectRows
        Try
            If _displayedCmd.Identifier <> Identifier Then
                Exit Sub
            End If
            DataGridHelper.IHighlightRowsSelectRows(ResultsDataGrid, indices, retainSelection)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ClearSelection() Implements IHighlightRows.ClearSelection
        Me.ResultsDataGrid.SelectedRows.Clear()
    End Sub

    Public Sub NavigateToFirstSelection() Implements IHighlightRows.NavigateToFirstSelection
        DataGridHelper.NavigateToFirstSelectedRow(Me.ResultsDataGrid)
    End Sub
#End Region

#Region " IVisual Property Memento "
    ''' <summary>
    ''' The getter stores only the Identifier and editor height, and returns Nothing when no command
    ''' is displayed. The setter ignores other memento types.
    ''' </summary>
    Public Property State() As SetMemento Implements Replay.IVisualPropertyMemento.State
        Get
            If DisplayedCommand IsNot Nothing Then
                Dim m As New SqlCommandControlVisualPropertyMemento
                m.Identifier = DisplayedCommand.Identifier
                m.CommandTextBoxHeight = CommandRichTextBox.Height
                Return m
            End If
            Return Nothing
        End Get
        Set(ByVal Value As SetMemento)
            If TypeOf Value Is SqlCommandControlVisualPropertyMemento Then
                _setState = DirectCast(Value, SqlCommandControlVisualPropertyMemento)
                ' A memento that arrives after load is applied at once.
                If Created Then PostLoadSetState(_setState)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clamps the height so the splitter stays inside the panel. Example: with a panel of 400, a
    ''' splitter of 5 and a memento height of 600, the result is 395. A result of zero or less
    ''' leaves the height unchanged.
    ''' </summary>
    Private Sub PostLoadSetState(ByVal m As SqlCommandControlVisualPropertyMemento)
        If m IsNot Nothing Then
            Dim newCommandHeight As Integer = Math.Min(m.CommandTextBoxHeight, Me.MainPanel.Height - Me.VSplitter.Height)
            If newCommandHeight > 0 Then Me.CommandRichTextBox.Height = newCommandHeight
        End If
    End Sub

    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements Replay.IVisualPropertyMemento.StateChanging

#End Region

    ''' <summary>
    ''' Raised from addCommandToSession with the previously displayed command and the newly added
    ''' one.
    ''' </summary>
    Private Sub RaiseIVisualPropertyMementoChangeArgs(ByVal oldObject As RepositoryObject, ByVal newObject As RepositoryObject)
        Dim e As New IVisualPropertyMementoChangeArgs(oldObject, newObject)
        RaiseEvent StateChanging(Me, e)
    End Sub

    Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripButton.Click
        execute()
    End Sub

    Private Sub BackStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackToolStripButton.Click
        Me.navigationButtonPressed(-1)
    End Sub

    Private Sub NextToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardToolStripButton.Click
        Me.navigationButtonPressed(1)
    End Sub

    Private Sub DisplayColsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayColsToolStripButton.Click
        Me.resizeGridColumns()
    End Sub

    Private Sub BrowseDataSourceToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseDataSourceToolStripButton.Click
        Me.BrowseDataSource()
    End Sub

    Private Sub FilterToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterToolStripButton.Click
        Me.launchFilterController()
    End Sub

    Private Sub ChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChartToolStripButton.Click
        Me.launchChart()
    End Sub

    ''' <summary>
    ''' Only user edits switch the description item to the separate object; text loaded by
    ''' populateCommandText is ignored through the flag.
    ''' </summary>
    Private Sub CommandRichTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandRichTextBox.TextChanged
        If Not IgnoreCommandTextChanged Then
            useFakeDescriptionObject()
        End If
    End Sub

End Class
