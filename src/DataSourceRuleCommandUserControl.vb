''' <summary>
''' Keeps a shared registry of row-highlighting controls and relays a grid selection made in one of
''' them to all the others. A control registers through Attach when it loads, passing its parent
''' form so that a nested handler detaches it when that form closes. Highlight walks the registry
''' under a lock, removes entries whose targets have been garbage collected, skips the sender and
''' calls SelectRows on the rest. DataSourceRuleCommandUserControl raises Highlight from its grid's
''' SelChange event and ignores incoming requests whose identifier differs from its command's.
''' </summary>
Public Class RowHighlightManager
#Region " Fields "

  ' The list of observers to the subject.
  ' Make the keys weak references so they can be garbage collected
  Private Shared Observers As New List(Of WeakReference)

#End Region

#Region " Static Members "

  Public Shared Sub Attach(ByVal sender As IHighlightRows)
    SyncLock Observers
      Observers.Add(New WeakReference(sender))
    End SyncLock
  End Sub


  Public Shared Sub Attach(ByVal sender As IHighlightRows, ByVal parentForm As Form)
    SyncLock Observers
      Observers.Add(New WeakReference(sender))
      ' The handler is not stored anywhere, but the delegate added to the form's FormClosing event
      ' keeps it alive as long as the form is.
      Dim handler As New FormClosingDetatchHandler(sender, parentForm)
    End SyncLock
  End Sub

  Public Shared Sub Detach(ByVal sender As IHighlightRows)
    SyncLock Observers
      Dim x As Integer
      ' The index advances only when nothing is removed, so adjacent entries are not skipped.
      ' Every entry pointing at sender is removed, which covers a control that was attached more
      ' than once.
      While x < Observers.Count()
        If Observers(x).Target Is sender Then
          Observers.RemoveAt(x)
        Else
          x += 1
        End If
      End While
    End SyncLock
  End Sub

  'Send a "do what you want" message to all the object waiting for an update
  Public Shared Sub Highlight(ByVal Sender As Object, ByVal e As RowHighlightManagerArgs)
    SyncLock Observers
      Dim x As Integer
      Dim Highlighter As IHighlightRows
      While x < Observers.Count
        ' A collected observer has a Nothing target, so TryCast yields Nothing and the dead entry
        ' is pruned in place without advancing the index.
        Highlighter = TryCast(Observers(x).Target, IHighlightRows)
        If Highlighter Is Nothing Then
          Observers.RemoveAt(x)
        Else
          ' The originating control is skipped so it does not reapply its own selection.
          If Not (Highlighter Is Sender) Then
            Highlighter.SelectRows(e.Identifier, e.RowIndexes, e.RetainExisting)
          End If
          x += 1
        End If
      End While
    End SyncLock
  End Sub

#End Region

  Private Class FormClosingDetatchHandler
    Private Form As Form
    Private Highlighter As IHighlightRows
    Sub New(ByVal sender As IHighlightRows, ByVal form As form)
      Highlighter = sender
      Me.Form = form
      AddHandler Form.FormClosing, AddressOf DoSomethingOnClose
    End Sub
    Protected Overridable Sub DoSomethingOnClose(ByVal sender As Object, ByVal e As FormClosingEventArgs)
      Try
        RowHighlightManager.Detach(Highlighter)
        ' Unsubscribing releases the form's reference to this handler once the observer is
        ' detached. Any exception here is swallowed so closing the form is never blocked.
        RemoveHandler Form.FormClosing, AddressOf DoSomethingOnClose
      Catch ex As Exception
      End Try
    End Sub
  End Class

End Class
Public Class RowHighlightManagerArgs
  Public Identifier As String
  Public RowIndexes() As Integer
  Public RetainExisting As Boolean = False
  ''' <summary>
  ''' RetainExisting defaults to False, so receivers replace their current selection rather than
  ''' adding to it.
  ''' </summary>
  Sub New(ByVal identifier As String, ByVal rowIndexes() As Integer)
    Me.New(identifier, rowIndexes, False)
  End Sub
  Sub New(ByVal identifier As String, ByVal rowIndexes() As Integer, ByVal retainExisting As Boolean)
    Me.Identifier = identifier
    Me.RowIndexes = rowIndexes
    Me.RetainExisting = retainExisting
  End Sub
End Class

Partial Public Class DataSourceRuleCommandUserControl
  Implements IRowSelected, IHighlightRows

#Region "Variables"
  Private _fc As RuleTreeGridController
  Private _dsrtc As DataSourceRuleTreeCommand
#End Region

#Region "Constructor"
  Sub New(ByVal dsrtc As DataSourceRuleTreeCommand)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _dsrtc = dsrtc

  End Sub
#End Region

#Region "Event Handlers"
  Private Sub DataSourceRuleCommandUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      TabControl.Dock = DockStyle.Fill
      Grid.Dock = DockStyle.Fill
      CommandTextRichTextBox.Dock = DockStyle.Fill
      Dim contextMenu = New ContextMenu
      DataGridHelper.AddGridDataViewMenuItems(Grid, contextMenu.MenuItems)
      Grid.ContextMenu = contextMenu
      DataGridHelper.AddDefaultClipboardHandlers(Grid)
      DataGridHelper.AddNavigateNextSelection(Grid, contextMenu.MenuItems)

      ' The form is populated before the control registers, so the grid is bound before any
      ' highlight request can reach it.
      populateForm()

      ' Add event handler that subscribes to the row highlight update
      RowHighlightManager.Attach(Me, MyBase.ParentForm)

      ToolStripHelper.ManageExpandingToolStripItem(DescToolStripItem)

    Catch ex As Exception
    End Try
  End Sub
  Private Sub populateForm()
    Try
      DescToolStripItem.Object = _dsrtc
      CommandTextRichTextBox.Text = _dsrtc.ExecutedCommand

      ' When there is error text, it is appended below the executed command and the command tab is
      ' shown instead of the results tab.
      If _dsrtc.ErrorText = "" Then
        TabControl.SelectedTab = ResultTabPage
      Else
        CommandTextRichTextBox.AppendText(vbNewLine)
        CommandTextRichTextBox.AppendText(_dsrtc.ErrorText)
        TabControl.SelectedTab = CommandTextTabPage
      End If

      buildFilterController()
    Catch ex As Exception
    End Try
  End Sub
  Private Sub Grid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles Grid.SelChange
    Try
      ' Notify observers about row selection changes here.
      RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(_dsrtc.Identifier, DataGridHelper.GetSelectedDataRowIndicies(Grid)))
    Catch ex As Exception
    End Try
  End Sub


#End Region

#Region "IRowSelected Interface"

  Public Event RowsSelected As IRowSelected.RowsSelectedEventHandler Implements IRowSelected.RowsSelected

#End Region

#Region "IHighlightRows Interface"

  Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements IHighlightRows.SelectRows
    Try
      ' Get out if not matched
      If _dsrtc.Identifier <> Identifier Then Return
      ' Reached only when the identifiers match, so grids showing other commands keep their own
      ' selection.
      DataGridHelper.IHighlightRowsSelectRows(Grid, indices, retainSelection)
    Catch ex As Exception
    End Try
  End Sub

#End Region

#Region "Methods"
  Public Sub ClearSelection() Implements IHighlightRows.ClearSelection
    Grid.SelectedRows.Clear()
  End Sub
  Public Sub NavigateToFirstSelection() Implements IHighlightRows.NavigateToFirstSelection

    DataGridHelper.NavigateToFirstSelectedRow(Me.Grid)

  End Sub

  Private Sub buildFilterController()
    _fc = New RuleTreeGridController(_dsrtc, Grid)
    ' The controller raises GridRebind whenever it rebinds the grid. The immediate call fills the
    ' row-count label for the initial binding.
    AddHandler _fc.GridRebind, AddressOf GridRebind
    GridRebind()

  End Sub


  Private Sub GridRebind()
    Try
      configureResultsGridVisuals()

    Catch
    End Try
  End Sub
  Private Sub configureResultsGridVisuals()
    RowCountToolStripLabel.Text = _fc.RowCountText()
  End Sub

  Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripButton.Click
    Try
      Dim newDatasourceRuleTreeCommand As IRepositoryObjectExecutable = _dsrtc
      ' CloneAndExecute produces a new command object, which replaces _dsrtc. populateForm then
      ' rebuilds the filter controller and tabs around the new result, while the identifier used
      ' for highlighting comes from the new command.
      _dsrtc = CType(newDatasourceRuleTreeCommand.CloneAndExecute(New RepositoryObjectExecutionContext), DataSourceRuleTreeCommand)
      populateForm()
    Catch ex As Exception
    End Try
  End Sub

#End Region

End Class
