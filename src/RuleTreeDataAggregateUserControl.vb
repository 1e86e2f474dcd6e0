' Edits the list of data aggregates (measures) kept by a rule tree or by one of its rules, in a
' window built from a source table's columns. The function list and the current measures are
' filled on load. New measures come from the selected columns and functions, and the current list
' can be reordered or copied by drag and drop, the clipboard and the Delete key. Nothing is
' written back until OK, which rebuilds the target collection in list order and can copy it down
' to all child rules. Format-string windows opened from the context menu are tracked per form and
' closed together with the parent form.
Imports System.Text

Public Class RuleTreeDataAggregateUserControl
    Implements IRuleTreeRuleEditor

#Region " Windows Form Designer generated code "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Tree-level editor: Rule stays Nothing, so the Changed event raised on OK carries no rule,
    ''' and the top-level rules of the tree are the ones a cascade reaches.
    ''' </summary>
    Public Sub New(ByVal tree As RuleTree, ByVal source As DataTable)
        Me.New()

        Rule = Nothing
        RuleRules = tree.Rules
        RuleTree = tree
        Aggregates = tree.DataAggregates
        SourceColumns = source.Columns
    End Sub
    ''' <summary>
    ''' Rule-level editor: edits the rule's own aggregates, and a cascade reaches only that rule's
    ''' descendants.
    ''' </summary>
    Public Sub New(ByVal rule As RuleTreeRule, ByVal source As DataTable)
        Me.New()

        Me.Rule = rule
        Me.RuleRules = rule.Rules
        Me.RuleTree = rule.RuleTree
        Me.Aggregates = rule.DataAggregates
        SourceColumns = source.Columns
    End Sub
#End Region

    Private Rule As RuleTreeRule
    Private RuleRules As RuleTreeRuleCollection
    Private RuleTree As RuleTree
    Private Aggregates As RuleTreeDataAggregateCollection
    Private SourceColumns As DataColumnCollection

    ''' <summary>
    ''' Prototype shown in the function list. AddNewAggsButton_Click finds it by reference and
    ''' always adds a fresh instance, never this one.
    ''' </summary>
    Private CountStarAggregate As New RuleTreeDataRowCountAggregate

    Private CoverageAggregate As New RuleTreeCoverageAggregate(True)

    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

    ''' <summary>
    ''' True only while a drag started from AggregatesListView is in progress, so DragEnter can
    ''' offer Move for an internal reorder.
    ''' </summary>
    Private AggregatesListViewItemDragging As Boolean

    ''' <summary>
    ''' Maps each open format-string window to the measures it edits, so the windows can be closed
    ''' when the parent form closes.
    ''' </summary>
    Private _formatForms As New Dictionary(Of Form, RuleTreeDataAggregateCollection)

#Region " EventHandlers "
    Private Sub RuleTreeDataAggregateUserControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The designer size becomes the smallest size the control may shrink to.
        Me.MinimumSize = Me.Size
        ListViewHelper.AddListViewKeyboardSelectAllHandler(AddColumnListView)
        ListViewHelper.AddListViewKeyboardSelectAllHandler(AddFuncListView)
        ListViewHelper.AddListViewKeyboardSelectAllHandler(AggregatesListView)
        populateForm()
    End Sub
    Private Sub AddNewAggsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewAggsButton.Click
        ' Builds the cross product of the selected columns and the selected column-based
        ' functions. For example, 2 columns and 3 such functions add 6 measures, each a DeepClone
        ' of the function prototype with ColumnName set.
        Try
            For Each colItem As ListViewItem In AddColumnListView.SelectedItems
                For Each funcItem As ListViewItem In AddFuncListView.SelectedItems
                    If TypeOf funcItem.Tag Is RuleTreeColumnBasedAggregate Then
                        Dim RuleAggregateFuncsItem As RuleTreeColumnBasedAggregate = CType(funcItem.Tag, RuleTreeColumnBasedAggregate)
                        Dim newColAgg As RuleTreeColumnBasedAggregate = CType(RuleAggregateFuncsItem.DeepClone, RuleTreeColumnBasedAggregate)
                        newColAgg.ColumnName = colItem.Text
                        addAggregateToList(newColAgg)
                    End If
                Next
            Next

            ' Row count and coverage do not depend on a column, so each is added at most once,
            ' even when no column is selected.
            Dim addCountStar As Boolean = False
            Dim addCoverage As Boolean = False
            For Each funcItem As ListViewItem In AddFuncListView.SelectedItems
                If funcItem.Tag Is CountStarAggregate Then
                    addCountStar = True
                End If
                If funcItem.Tag Is CoverageAggregate Then
                    addCoverage = True
                End If
            Next
            If addCountStar Then addAggregateToList(New RuleTreeDataRowCountAggregate)
            If addCoverage Then addAggregateToList(New RuleTreeCoverageAggregate(True))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub FormOKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormOKButton.Click
        Try
            ' The target collection is emptied and refilled from the list, so list order becomes
            ' the stored order, and removed items are dropped.
            Me.Aggregates.Clear()
            Dim item As ListViewItem
            For Each item In Me.AggregatesListView.Items
                Me.Aggregates.Add(CType(item.Tag, RuleTreeDataAggregate))
            Next
            If CascadeCheckBox.Checked Then
                CascadeAggregates(RuleRules, Aggregates)
            End If
            RaiseEvent Changed(Me, New RuleTreeRuleEditorChangedArgs(Rule, False))
            Me.ParentForm.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Recursively gives every rule at every depth below rc its own DeepClone of aggs. Rules that
    ''' already had aggregates have them replaced, not merged.
    ''' </summary>
    Private Sub CascadeAggregates(ByVal rc As RuleTreeRuleCollection, ByVal aggs As RuleTreeDataAggregateCollection)
        Dim r As RuleTreeRule
        For Each r In rc
            r.DataAggregates = aggs.DeepClone
            CascadeAggregates(r.Rules, aggs)
        Next
    End Sub
    Private Sub FormCancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormCancelButton.Click
        Me.ParentForm.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Returns the same aggregate objects the selected items hold in Tag, in selection order. It is
    ''' used for both clipboard copy and drag data.
    ''' </summary>
    Private Function buildSelectedAggregates() As RuleTreeDataAggregateCollection
        Dim out As New RuleTreeDataAggregateCollection
        Dim item As ListViewItem
        For Each item In AggregatesListView.SelectedItems
            Dim agg As RuleTreeDataAggregate = CType(item.Tag, RuleTreeDataAggregate)
            out.Add(agg)
        Next
        Return out
    End Function

#Region " Aggregates List View Handlers "
    Private Sub AggregatesListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AggregatesListView.KeyUp
        Try
            If e.KeyCode = Keys.Delete Then
                Me.deleteSelectedAggregates()
            ElseIf e.Control Then
                If e.KeyCode = Keys.V Then
                    ClipboardPaste()
                End If
                If e.KeyCode = Keys.C Then
                    ClipboardCopy()
                End If
                If e.KeyCode = Keys.X Then
                    ClipboardCut()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copy happens before delete, so the clipboard holds the items before they leave the list.
    ''' </summary>
    Private Sub ClipboardCut()
        Try
            ClipboardCopy()
            deleteSelectedAggregates()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub ClipboardCopy()
        Try
            Dim doc As New DataObjectContainer(buildSelectedAggregates)
            System.Windows.Forms.Clipboard.SetDataObject(doc)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ClipboardPaste()
        Try
            Dim dc As RuleTreeDataAggregateCollection = DragDropHelper.TryGetRuleTreeDataAggregateCollection(System.Windows.Forms.Clipboard.GetDataObject)
            If dc Is Nothing Then Exit Sub
            ' A clipboard paste always appends at the end of the list.
            PasteAt(dc, AggregatesListView.Items.Count)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub AggregatesListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AggregatesListView.DragDrop
        Try
            Dim dc As RuleTreeDataAggregateCollection = DragDropHelper.TryGetRuleTreeDataAggregateCollection(e.Data)
            If dc Is Nothing Then Exit Sub
            ' A drop below the last item or on empty space gives a negative index, which is
            ' treated as appending.
            Dim li As Integer = ListViewHelper.GetIndexUnderMouse(AggregatesListView)

            If li < 0 Then
                li = AggregatesListView.Items.Count()
            End If

            'If effect is move then we need to move the selected rules.
            If e.Effect = DragDropEffects.Move Then
                ' The insertion point is shifted down by one for each moved item above it, because
                ' those items are removed first. For example, with items 0 to 4, items 1 and 3
                ' selected and a drop on item 4: li goes from 4 to 2, and the list becomes
                ' 0,2,1,3,4.
                Dim reLi As Integer = li
                Dim selItems As New ArrayList
                Dim i As Integer
                For Each i In AggregatesListView.SelectedIndices
                    selItems.Add(AggregatesListView.Items(i))
                    'Adjust insert position if deleteing items before it
                    If i < reLi Then
                        li = li - 1
                    End If
                Next

                ' Now remove the items from the list.
                Dim item As ListViewItem
                For Each item In selItems
                    item.Remove()
                Next

                ' Finally, re-insert'em in the right place.
                For Each item In selItems
                    AggregatesListView.Items.Insert(li, item)
                    li = li + 1
                Next

            Else
                ' For a Copy drop, the dropped collection is inserted at the drop index, whether
                ' the drag came from this list or from elsewhere.
                PasteAt(dc, li)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Measures are inserted consecutively from index, keeping their collection order. A row
    ''' count measure goes to the top, and only when none is present yet.
    ''' </summary>
    Private Sub PasteAt(ByVal aggs As RuleTreeDataAggregateCollection, ByVal index As Integer)
        ' The index moves on only when a row count was actually inserted at the top, because that
        ' shifts every later position down by one. For example, pasting [count, sum] at index 2
        ' with no count present puts the count at 0 and the sum at 3.
        Dim agg As RuleTreeDataAggregate
        For Each agg In aggs
            If TypeOf agg Is RuleTreeDataRowCountAggregate Then
                Dim countBefore As Integer = AggregatesListView.Items.Count
                addAggregateToList(agg)
                If AggregatesListView.Items.Count > countBefore Then index += 1
            Else
                createAggregateItem(index, agg)
                index += 1
            End If
        Next
    End Sub


    Private Sub AggregatesListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AggregatesListView.DragEnter
        Try
            ' When the data holds no aggregate collection, no effect is set, so the drop is
            ' refused.
            If DragDropHelper.TryGetRuleTreeDataAggregateCollection(e.Data) Is Nothing Then Exit Sub

            ' A drag from this same list moves items unless Shift is held. Every other case
            ' copies.
            If AggregatesListViewItemDragging AndAlso Not DragDropHelper.KeyStatePresent(e, DragDropHelper.KeyStates.ShiftMask) Then
                e.Effect = DragDropEffects.Move
                Exit Sub
            End If

            e.Effect = DragDropEffects.Copy
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AggregatesListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles AggregatesListView.ItemDrag
        Try
            AggregatesListViewItemDragging = True
            ' DoDragDrop returns only when the drag ends, so the flag stays set through the
            ' DragEnter and DragDrop of the same list. Finally clears it even if the drag fails.
            DoDragDrop(New DataObjectContainer(buildSelectedAggregates), DragDropEffects.Copy Or DragDropEffects.Move)

        Catch ex As Exception
        Finally
            AggregatesListViewItemDragging = False
        End Try

    End Sub


#End Region

    Private Sub deleteSelectedAggregates()
        ListViewHelper.DeleteSelectedItems(AggregatesListView)
    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Try
            deleteSelectedAggregates()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub FormatMaskToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormatMaskToolStripMenuItem.Click
        Try
            ' The window title lists every selected measure after "Format string for".
            Dim T As New StringBuilder
            T.Append("Format string for")
            Dim selAggs As New RuleTreeDataAggregateCollection
            Dim initialMask As String = Nothing
            For Each li As ListViewItem In AggregatesListView.SelectedItems
                Dim agg As RuleTreeDataAggregate = CType(li.Tag, RuleTreeDataAggregate)
                ' The first non-empty FormatString among the selected measures is the one offered
                ' for editing.
                If initialMask = "" AndAlso agg.FormatString <> "" Then
                    initialMask = agg.FormatString
                End If
                selAggs.Add(agg)
                T.Append(" ")
                T.Append(agg.ToString)
            Next
            Dim frmt As New FormatStringForm(T.ToString, initialMask)
            frmt.Tag = selAggs
            _formatForms.Add(frmt, selAggs)
            ' The window is shown modeless under the same MDI parent, so it can outlive the click.
            ' _formatForms and the FormClosed handler track it until it closes.
            frmt.MdiParent = Me.ParentForm.MdiParent
            AddHandler frmt.FormClosed, AddressOf Me.FormatMaskFormClosed
            frmt.Show()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub FormatMaskFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Try
            Dim frmt As FormatStringForm = CType(sender, FormatStringForm)
            _formatForms.Remove(frmt)
            ' Only OK applies the string, and it goes to every measure chosen when the window
            ' opened. These are the same objects the list items hold, so the change appears in
            ' what OK later stores.
            If frmt.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim selAggs As RuleTreeDataAggregateCollection = CType(frmt.Tag, RuleTreeDataAggregateCollection)
                For Each agg As RuleTreeDataAggregate In selAggs
                    agg.FormatString = frmt.FormatString
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub ParentFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        CloseOwnedForms()
    End Sub
    Private Sub CloseOwnedForms()
        Try
            ' The keys are copied to an array first, because each Close raises
            ' FormatMaskFormClosed, which removes that form from _formatForms. With no forms open,
            ' the array is empty.
            Dim tc(_formatForms.Count - 1) As Form
            _formatForms.Keys.CopyTo(tc, 0)
            For Each f As Form In tc
                f.Close()
            Next
        Catch ex As Exception
        End Try

    End Sub
    Private Sub createAggregateItem(ByVal agg As RuleTreeDataAggregate)
        Dim li As ListViewItem = AggregatesListView.Items.Add(agg.ToString)
        li.Tag = agg
    End Sub
    Private Sub createAggregateItem(ByVal index As Integer, ByVal agg As RuleTreeDataAggregate)
        Dim li As ListViewItem = AggregatesListView.Items.Insert(index, agg.ToString)
        li.Tag = agg
    End Sub
    Private Sub populateForm()
        Try
            populateAggregates()

            ' ListView.Clear removes the columns as well as the items, so each list gets its
            ' header column again after it is filled.
            AddColumnListView.Clear()
            Dim Sc As DataColumn
            For Each Sc In SourceColumns
                AddColumnListView.Items.Add(Sc.ColumnName)
            Next
            AddColumnListView.Columns.Add("Columns")
            ListViewHelper.SetColumnWidths(AddColumnListView)

            AddFuncListView.Clear()
            ' Each function item keeps its prototype aggregate in Tag. The column-based prototypes
            ' have an empty column name, which AddNewAggsButton_Click fills from a clone.
            AddFuncListView.Items.Add(Me.CountStarAggregate.ToString).Tag = Me.CountStarAggregate
            AddFuncListView.Items.Add(Me.CoverageAggregate.ToString).Tag = Me.CoverageAggregate
            Dim f As String
            For Each f In RuleTreeDataColumnAggregate.KnownFunctions
                Dim da As New RuleTreeDataColumnAggregate("", f)
                AddFuncListView.Items.Add(da.ToString).Tag = da
            Next
            For Each f In RuleTreeDataColumnAggregateSubSetRatio.KnownFunctions
                Dim da As New RuleTreeDataColumnAggregateSubSetRatio("", f)
                AddFuncListView.Items.Add(da.ToString).Tag = da
            Next
            AddFuncListView.Columns.Add("Function")
            ListViewHelper.SetColumnWidths(AddFuncListView)
            ' Closing the parent form closes any format-string windows still open from this
            ' control.
            AddHandler Me.ParentForm.FormClosed, AddressOf Me.ParentFormClosed
        Catch ex As Exception
        End Try
    End Sub
    Private Sub populateAggregates()
        AggregatesListView.Clear()
        Dim agg As RuleTreeDataAggregate
        For Each agg In Aggregates
            addAggregateToList(agg)
        Next
        AggregatesListView.Columns.Add("Measure")
        ListViewHelper.SetColumnWidths(AggregatesListView)
    End Sub
    ''' <summary>
    ''' A row count always sits at the top of the list, and a second one is silently ignored. All
    ''' other measures are appended at the end.
    ''' </summary>
    Private Sub addAggregateToList(ByVal agg As RuleTreeDataAggregate)
        If TypeOf agg Is RuleTreeDataRowCountAggregate Then
            For Each li As ListViewItem In AggregatesListView.Items
                If TypeOf li.Tag Is RuleTreeDataRowCountAggregate Then
                    Exit Sub
                End If
            Next
            createAggregateItem(0, agg)
        Else
            createAggregateItem(agg)
        End If
    End Sub
End Class
