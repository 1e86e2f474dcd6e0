''' <summary>
''' Lets the user edit a list of rule-tree rules in a dialog. The edits go to a working list (Rules)
''' that mirrors the list view item for item, and each item's Tag holds its rule. Clipboard keys and
''' buttons, drag and drop, deletion and the coverage sorts all change Rules and the view together,
''' and populate rebuilds the view from Rules. A drag that starts in this list sets a flag, so
''' dropping back onto it moves the items instead of inserting new ones. Only OK writes back: it
''' refills the constructor's collection from Rules and raises Changed, while Cancel just closes.
''' </summary>
Public Class RuleTreeRuleCollectionEditorForm
    Implements IRuleTreeRuleCollectionEditor

    ''' <summary>
    ''' The caller's collection; it is not touched until OK, which clears and refills it.
    ''' </summary>
    Private OriginalRules As RuleTreeRuleCollection
    ''' <summary>
    ''' Its order must match RulesListView's items, because moves and inserts apply the same index
    ''' to both.
    ''' </summary>
    Private Rules As New List(Of RuleTreeRule)
    Private RuleTreeDataViews As RuleTreeDataViewController
    Private Description As String
    Sub New(ByVal desc As String, ByVal rules As RuleTreeRuleCollection, ByVal dvc As RuleTreeDataViewController)
        InitializeComponent()
        OriginalRules = rules
        ' Edits work on this list, so closing without OK leaves OriginalRules unchanged.
        Me.Rules = rules.ToListOf
        Description = desc
        RuleTreeDataViews = dvc
    End Sub

    Private Sub RuleTreeRuleCollectionEditorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            populate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub populate()
        populate(Rules)
    End Sub


    Private Sub populate(ByVal rc As ICollection)
        ' Clear removes the columns as well as the items, so the single "Rule" column is added
        ' again after the items.
        RulesListView.Clear()
        For Each rule As RuleTreeRule In rc
            createAggregateItem(rule)
        Next
        RulesListView.Columns.Add("Rule")
        ListViewHelper.SetColumnWidths(RulesListView)
    End Sub

    Private Sub createAggregateItem(ByVal rule As RuleTreeRule)
        Dim sl As ListViewItem = RulesListView.Items.Add(rule.Description)
        sl.Tag = rule
    End Sub

    ''' <summary>
    ''' Used by PasteAt so the view stays in step with Rules.Insert at the same index.
    ''' </summary>
    Private Sub createAggregateItem(ByVal index As Integer, ByVal rule As RuleTreeRule)
        Dim sl As ListViewItem = RulesListView.Items.Insert(index, rule.Description)
        sl.Tag = rule
    End Sub

    Public Overrides Sub Refresh()
        Try
            MyBase.Refresh()
            ' Rebuilds the view from Rules, so the view reflects the working list rather than the
            ' caller's collection.
            populate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+V, Ctrl+C and Ctrl+X act on the clipboard; Delete without Ctrl removes the selected
    ''' rules.
    ''' </summary>
    Private Sub RulesListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RulesListView.KeyUp
        Try
            If e.Control Then
                If e.KeyCode = Keys.V Then
                    ClipboardPaste()
                End If
                If e.KeyCode = Keys.C Then
                    ClipboardCopy()
                End If
                If e.KeyCode = Keys.X Then
                    ClipboardCut()
                End If
            Else
                If e.KeyCode = Keys.Delete Then
                    deleteSelectedRules()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CutToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripButton.Click
        ClipboardCut()
    End Sub
    Private Sub CopyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripButton.Click
        ClipboardCopy()
    End Sub
    Private Sub PasteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripButton.Click
        ClipboardPaste()
    End Sub

    Private Sub ClipboardCut()
        ' The copy must run first, because deleteSelectedRules removes the selected items that
        ' ClipboardCopy reads.
        ClipboardCopy()
        deleteSelectedRules()
    End Sub
    Private Sub ClipboardPaste()
        Try
            Dim rs As RuleTreeRuleCollection = DragDropHelper.TryGetRuleTreeRuleCollection(Clipboard.GetDataObject())
            If rs IsNot Nothing Then
                ' Pasted rules go in at the top, also in an empty list.
                Dim index As Integer = 0
                PasteAt(rs, index)
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub ClipboardCopy()
        Try
            Dim rc As New RuleTreeRuleCollection
            ' The clipboard collection keeps the order in which the selection is enumerated.
            For Each lvi As ListViewItem In RulesListView.SelectedItems
                Dim ag As RuleTreeRule = lvi.Tag
                rc.AddClone(ag)
            Next
            ' Wrapped, as Mono's clipboard offers a bare object in no format.
            Clipboard.SetDataObject(New DataObject(rc))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub deleteSelectedRules()
        Try
            ' Rules are removed by their Tag while the selection still exists; the list view items
            ' are deleted only afterwards.
            For Each lvi As ListViewItem In RulesListView.SelectedItems
                Dim ag As RuleTreeRule = lvi.Tag
                Rules.Remove(ag)
            Next
            ListViewHelper.DeleteSelectedItems(RulesListView)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tries a whole collection first, then a single rule wrapped in a new collection, then a rule
    ''' tree whose rules are deep-cloned; the first format that is found wins.
    ''' </summary>
    Private Function tryAndWorkOutWhatWasSent(ByVal dObj As IDataObject) As RuleTreeRuleCollection
        Dim ags As RuleTreeRuleCollection = DragDropHelper.TryGetRuleTreeRuleCollection(dObj)
        If ags Is Nothing Then
            Dim ag As RuleTreeRule = DragDropHelper.TryGetRuleTreeRule(dObj)
            If ag IsNot Nothing Then
                ags = New RuleTreeRuleCollection(ag)
            End If
        End If
        If ags Is Nothing Then
            Dim r As RuleTree = DragDropHelper.TryGetRuleTree(dObj)
            ags = r.Rules.DeepClone
        End If
        Return ags
    End Function

    Private Sub RulesListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RulesListView.DragDrop
        Try
            Dim ags As RuleTreeRuleCollection = tryAndWorkOutWhatWasSent(e.Data)
            If ags Is Nothing Then
                Return
            End If

            Dim index As Integer = ListViewHelper.GetIndexUnderMouse(RulesListView)
            ' With no item under the mouse, the drop appends after the last item.
            If index < 0 Then
                index = RulesListView.Items.Count
            End If

            ' A move reorders the existing items and ignores the dropped collection, which was
            ' only checked for being non-null.
            If e.Effect = DragDropEffects.Move AndAlso sender Is RulesListView Then
                Dim indexDiff As Integer = index
                Dim lis As New ArrayList
                For Each selectedIndex As Integer In RulesListView.SelectedIndices
                    lis.Add(RulesListView.Items(selectedIndex))
                    ' Each selected item above the drop point shifts that point up by one once it
                    ' is removed. Example: with items 0 to 4, items 1 and 3 selected and a drop on
                    ' item 4, index becomes 2. The remaining items are 0, 2, 4, and inserting at 2
                    ' and then 3 gives 0, 2, 1, 3, 4.
                    If selectedIndex < indexDiff Then
                        index -= 1
                    End If
                Next
                ' All items are removed before any is reinserted, so the adjusted index refers to
                ' the shortened list.
                For Each lvi As ListViewItem In lis
                    lvi.Remove()
                    Me.Rules.Remove(lvi.Tag)
                Next
                For Each lvi As ListViewItem In lis
                    RulesListView.Items.Insert(index, lvi)
                    Me.Rules.Insert(index, lvi.Tag)
                    index += 1
                Next
            Else
                PasteAt(ags, index)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Incrementing the index keeps the incoming order. Example: rules A and B pasted at 0 end up
    ''' at 0 and 1, ahead of the old first rule.
    ''' </summary>
    Private Sub PasteAt(ByVal rules As RuleTreeRuleCollection, ByVal index As Integer)
        For Each ag As RuleTreeRule In rules
            Me.Rules.Insert(index, ag)
            createAggregateItem(index, ag)
            index += 1
        Next
    End Sub

    Private Sub RulesListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RulesListView.DragEnter
        Try
            ' If none of the three formats is present, Effect stays at its default and the drop is
            ' refused.
            If DragDropHelper.TryGetRuleTreeRuleCollection(e.Data) Is Nothing AndAlso DragDropHelper.TryGetRuleTreeRule(e.Data) Is Nothing AndAlso DragDropHelper.TryGetRuleTree(e.Data) Is Nothing Then
                Return
            End If
            ' Move is chosen only for a drag that started in this list and without Shift held;
            ' Shift forces Copy.
            If RulesListViewItemDragging AndAlso Not DragDropHelper.KeyStatePresent(e, DragDropHelper.KeyStates.ShiftMask) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only while DoDragDrop in ItemDrag is running; that call blocks until the drop ends, and
    ''' Finally resets the flag.
    ''' </summary>
    Private RulesListViewItemDragging As Boolean
    Private Sub RulesListView_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles RulesListView.ItemDrag
        Try
            RulesListViewItemDragging = True
            Dim ags As RuleTreeRuleCollection = buildSelectedRules()
            DoDragDrop(New DataObjectContainer(ags), DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception

        Finally
            RulesListViewItemDragging = False
        End Try
    End Sub

    Private Function buildSelectedRules() As RuleTreeRuleCollection
        Dim ags As New RuleTreeRuleCollection
        For Each lvi As ListViewItem In RulesListView.SelectedItems
            Dim ag As RuleTreeRule = lvi.Tag
            ' Deep clones are dragged, so a copy dropped elsewhere does not share rule objects
            ' with this list.
            ags.Add(ag.DeepClone())
        Next
        Return ags
    End Function

    Public Event Changed(ByVal sender As Object, ByVal rules As RuleTreeRuleCollection) Implements IRuleTreeRuleCollectionEditor.Changed

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Try
            ' The collection is cleared and refilled through AddClone in Rules' current order, and
            ' only then is Changed raised with it.
            OriginalRules.Clear()
            For Each ag As RuleTreeRule In Rules
                OriginalRules.AddClone(ag)
            Next
            RaiseEvent Changed(Me, OriginalRules)
        Catch ex As Exception
        Finally
            ' Kept in Finally so the form closes even if the write-back throws.
            Me.Close()
        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub

    Private Sub SortCoverageAscToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCoverageAscToolStripButton.Click
        Try
            Me.sortAndPopulate(New RuleTreeRuleViewCountComparer(Me.RuleTreeDataViews, True))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SortCoverageDescToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCoverageDescToolStripButton.Click
        Try
            Me.sortAndPopulate(New RuleTreeRuleViewCountComparer(Me.RuleTreeDataViews, False))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sorts the working list in place, then rebuilds the view from it so the two stay in the same
    ''' order.
    ''' </summary>
    Private Sub sortAndPopulate(ByVal comparer As Comparer(Of RuleTreeRule))
        Try
            Rules.Sort(comparer)
            populate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Orders rules by the row count that the data view controller reports for each rule.
    ''' </summary>
    Private Class RuleTreeRuleViewCountComparer
        Inherits Comparer(Of RuleTreeRule)

        Private ascending As Boolean
        Private dataViews As RuleTreeDataViewController

        Sub New(ByVal views As RuleTreeDataViewController, ByVal ascending As Boolean)
            Me.dataViews = views
            Me.ascending = ascending
        End Sub

        Public Overrides Function Compare(ByVal x As RuleTreeRule, ByVal y As RuleTreeRule) As Integer
            If ascending Then
                ' Ascending subtracts y's count from x's count. Example: counts 3 and 5 give -2,
                ' so x comes first.
                Return Me.dataViews.RuleRowCount(x) - Me.dataViews.RuleRowCount(y)
            End If
            ' Descending swaps the operands, so 3 and 5 give 2 and the larger count comes first.
            Return Me.dataViews.RuleRowCount(y) - Me.dataViews.RuleRowCount(x)
        End Function
    End Class
End Class
