' Windows Forms editor for the shared, ordered list DataGridHelper.GridCellFormatters of
' conditional cell styles. The list view mirrors that list item for item, each item's Tag holding
' its style, so list view indices are used directly as indices into the shared list. Selecting an
' item loads its description, enabled flag, colours and regex into the editing controls, and their
' change handlers write back to the selected style through CurrentCellFetch. Toolbar actions add,
' delete and reorder styles, changing the shared list first and the list view second. Nearly every
' handler swallows exceptions in an empty Catch.
Imports System.Collections.Generic

Public Class UserPropertiesForm

    ''' <summary>
    ''' Default window colour, put back on the regex box after each change that does not throw,
    ''' clearing the red error tint.
    ''' </summary>
    Private backGround As Color = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)

    Private Sub UserPropertiesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The code assumes at most one selected item (SelectedItems(0), CurrentCellFetch). The
            ' throw lands in the empty Catch, so sizing and population are skipped and the list
            ' stays empty.
            If CellFetchListView.MultiSelect Then Throw New ArgumentException("Maintain all the list code!")

            ' The designer size becomes the minimum, so the form can only grow.
            Me.MinimumSize = Me.Size
            CellFetchListView.Dock = DockStyle.Fill
            populateCellFetchListView()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCloseButton.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub populateCellFetchListView()
        Try
            CellFetchListView.Clear()
            CellFetchListView.Columns.Clear()
            ' Items are added in list order, so item i always shows GridCellFormatters(i);
            ' CellStyleDelete and MoveCurrent depend on this alignment.
            For Each cs As DataGridConditionalCellStyle In DataGridHelper.GridCellFormatters
                addCellFetchListItem(cs)
            Next

            ' The column is added after the items; a width of -1 asks Windows Forms to size it to
            ' the longest item text.
            CellFetchListView.Columns.Add("Description", -1)
            ListViewHelper.SetColumnWidths(CellFetchListView)
        Catch ex As Exception
        End Try
    End Sub

    Private Function addCellFetchListItem(ByVal cf As DataGridConditionalCellStyle) As ListViewItem
        ' The style is passed so it can serve as the item's Tag, which the handlers read back. The
        ' item is returned so CellStyleAdd can select it.
        Dim s As ListViewItem = ListViewHelper.CreateListItem(cf.Description, cf, 0)
        CellFetchListView.Items.Add(s)
        Return s
    End Function

    Private Sub CellFetchListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CellFetchListView.KeyUp
        Try
            If e.KeyCode = Keys.Delete Then
                CellStyleDelete()
            End If
            ' Marked handled for every key, not only Delete.
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CellFetchListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellFetchListView.SelectedIndexChanged
        Try
            ' Editors load whenever something is selected. When the selection is cleared, they
            ' keep showing the last style.
            If CellFetchListView.SelectedItems.Count > 0 Then
                populateCellFetchArea()
            End If
            Dim enabled As Boolean = CellFetchListView.SelectedItems.Count = 1
            NavUpToolStripButton.Enabled = enabled
            NavDownToolStripButton.Enabled = enabled
            DeleteToolStripButton.Enabled = enabled
        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateCellFetchArea()
        Try
            ' The Tag is implicitly converted back to the style object stored by
            ' addCellFetchListItem.
            Dim cf As DataGridConditionalCellStyle = CellFetchListView.SelectedItems(0).Tag

            CellFetchDescTextBox.Text = cf.Description
            ' Only regex styles have an editable description; other kinds keep theirs fixed.
            CellFetchDescTextBox.Enabled = TypeOf cf Is DataGridRegexMatchCellStyle
            CellFetchEnabledCheckBox.Checked = cf.Enabled
            CellFetchForePanel.BackColor = cf.ForeColor
            CellFetchBackPanel.BackColor = cf.BackColor

            Dim rmcf As DataGridRegexMatchCellStyle = TryCast(cf, DataGridRegexMatchCellStyle)
            If rmcf IsNot Nothing Then
                CellFetchRegexTextBox.Enabled = True
                CellFetchRegexTextBox.Text = rmcf.Regex
            Else
                CellFetchRegexTextBox.Enabled = False
                ' Setting Text raises CellFetchRegexTextBox_TextChanged. For a non-regex style
                ' that handler writes nothing and only resets the colour.
                CellFetchRegexTextBox.Text = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private ReadOnly Property CurrentCellFetch() As DataGridConditionalCellStyle
        Get
            ' Throws when nothing is selected. Callers catch it silently, so edits made with no
            ' selection are dropped.
            Return CellFetchListView.SelectedItems(0).Tag
        End Get
    End Property

    Private Sub CellFetchDescTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellFetchDescTextBox.TextChanged
        Try
            ' Loading a style sets this text and raises this event. The comparison stops that load
            ' from writing the same value back.
            If CellFetchDescTextBox.Text <> CurrentCellFetch.Description Then
                CurrentCellFetch.Description = CellFetchDescTextBox.Text
                ' Keeps the list item's caption in step with the edited description.
                CellFetchListView.SelectedItems(0).Text = CellFetchDescTextBox.Text
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CellFetchEnabledCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellFetchEnabledCheckBox.CheckedChanged
        Try
            If CellFetchEnabledCheckBox.Checked <> CurrentCellFetch.Enabled Then
                CurrentCellFetch.Enabled = CellFetchEnabledCheckBox.Checked
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CellFetchForePanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CellFetchForePanel.Click
        Try
            ' Passing a property ByRef makes VB copy the value in and assign it back after the
            ' call. The colour is therefore reassigned even when the dialog is cancelled, with the
            ' unchanged value. The panel then shows the result.
            EditColor(CurrentCellFetch.ForeColor)
            CellFetchForePanel.BackColor = CurrentCellFetch.ForeColor
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CellFetchBackPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CellFetchBackPanel.Click
        Try
            EditColor(CurrentCellFetch.BackColor)
            CellFetchBackPanel.BackColor = CurrentCellFetch.BackColor
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The dialog opens on the current colour; c changes only when the user confirms with OK.
    ''' </summary>
    Private Sub EditColor(ByRef c As Color)
        Try
            ColorDialog.Color = c
            If ColorDialog.ShowDialog = DialogResult.OK Then
                c = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CellFetchRegexTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellFetchRegexTextBox.TextChanged
        Try
            ' If any step throws, including assigning Regex, the Catch paints the box red. The
            ' next change that completes without error restores backGround.
            Dim rmcf As DataGridRegexMatchCellStyle = TryCast(CurrentCellFetch, DataGridRegexMatchCellStyle)
            If rmcf IsNot Nothing Then
                If CellFetchRegexTextBox.Text <> rmcf.Regex Then
                    rmcf.Regex = CellFetchRegexTextBox.Text
                End If
            End If
            CellFetchRegexTextBox.BackColor = backGround
        Catch ex As Exception
            CellFetchRegexTextBox.BackColor = Color.Red
        End Try
    End Sub

    Private Sub CellStyleAdd(ByVal cs As DataGridConditionalCellStyle)
        Try
            ' The shared list is appended first so the new item's index matches. Selecting the new
            ' item raises SelectedIndexChanged, which loads it into the editors.
            DataGridHelper.GridCellFormatters.Add(cs)
            addCellFetchListItem(cs).Selected = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CellStyleDelete()
        Try
            Dim indexList As New List(Of DataGridConditionalCellStyle)
            Dim itemList As New List(Of ListViewItem)
            ' Lowest selected index, used to choose what to select afterwards; deleting index 3 of
            ' 5 passes 3.
            Dim min As Integer = Integer.MaxValue
            ' Styles and items are gathered first and removed by reference afterwards, because
            ' removing by index inside this loop would shift later indices.
            For Each i As Integer In CellFetchListView.SelectedIndices
                indexList.Add(DataGridHelper.GridCellFormatters(i))
                itemList.Add(CellFetchListView.Items(i))
                min = Math.Min(min, i)
            Next
            For Each cs As DataGridConditionalCellStyle In indexList
                DataGridHelper.GridCellFormatters.Remove(cs)
            Next
            For Each li As ListViewItem In itemList
                li.Remove()
            Next
            ListViewHelper.SelectNearestItemAfterDelete(CellFetchListView, min)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MoveCurrent(ByVal offset As Integer)
        Try
            ' Only a single selection can be moved.
            If CellFetchListView.SelectedItems.Count <> 1 Then Exit Sub
            Dim index As Integer = CellFetchListView.SelectedIndices(0)
            If index < 0 Then Exit Sub
            Dim dest As Integer = index + offset
            ' Out-of-range targets do nothing. With 4 styles, index 3 and offset +1 give dest 4,
            ' which is above 3, so the method exits.
            If dest < 0 OrElse dest > DataGridHelper.GridCellFormatters.Count - 1 Then
                Exit Sub
            End If
            Dim tmp As DataGridConditionalCellStyle = DataGridHelper.GridCellFormatters(index)
            DataGridHelper.GridCellFormatters(index) = DataGridHelper.GridCellFormatters(dest)
            DataGridHelper.GridCellFormatters(dest) = tmp
            ' The list view is rebuilt from the swapped list. The moved style is then found by
            ' reference and reselected, which reloads the editors.
            Me.populateCellFetchListView()
            For Each li As ListViewItem In CellFetchListView.Items
                If li.Tag Is tmp Then
                    li.Selected = True
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
        CellStyleDelete()
    End Sub

    Private Sub NavUpToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavUpToolStripButton.Click
        MoveCurrent(-1)
    End Sub

    Private Sub NavDownToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavDownToolStripButton.Click
        MoveCurrent(1)
    End Sub

    ''' <summary>
    ''' A plain click on the split button adds a regex style, the same as the Regular Expression
    ''' menu entry.
    ''' </summary>
    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripSplitButton.ButtonClick
        Try
            CellStyleAdd(New DataGridRegexMatchCellStyle())
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NullToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NullToolStripMenuItem.Click
        Try
            ' Adds a style of the DBNull kind, selected immediately so it can be edited.
            CellStyleAdd(New DataGridDBNullCellStyle())
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XMLInvalidCharsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMLInvalidCharsToolStripMenuItem.Click
        Try
            CellStyleAdd(New DataGridInvalidXMLCharCellStyle())
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RegularExpressionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegularExpressionToolStripMenuItem.Click
        Try
            CellStyleAdd(New DataGridRegexMatchCellStyle())
        Catch ex As Exception

        End Try
    End Sub
End Class
