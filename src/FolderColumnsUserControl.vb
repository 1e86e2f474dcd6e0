''' <summary>
''' Lets the user choose which columns a repository folder view shows. The left list offers every
''' available column and the right list shows the chosen set held in _cols. Dragging selected items
''' from either list onto the right list inserts clones at the drop point. For a drag that starts in
''' the right list, the originals are then removed, so the drag becomes a reorder. An empty _cols
''' means "use defaults": the right list then shows the default columns, disabled. The checkbox
''' switches between that empty state and an editable copy of the defaults.
''' </summary>
Public Class FolderColumnsUserControl

    Private _cols As RepositoryFolderDisplayColumnCollection
    ''' <summary>
    ''' Holds the original columns of the drag in progress, so the drop handler can remove them
    ''' after inserting their clones. It is reset to Nothing once DoDragDrop returns.
    ''' </summary>
    Private _draggedCols As RepositoryFolderDisplayColumnCollection

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Sub New(ByVal cols As RepositoryFolderDisplayColumnCollection)
        Me.New()
        ' A missing collection becomes an empty one, which the control treats as "use the default
        ' columns".
        If cols Is Nothing Then
            _cols = New RepositoryFolderDisplayColumnCollection
        Else
            _cols = cols
        End If
    End Sub

#End Region

    Public Property DisplayColumns() As RepositoryFolderDisplayColumnCollection
        Get
            Return _cols
        End Get
        Set(ByVal Value As RepositoryFolderDisplayColumnCollection)
            _cols = Value
        End Set
    End Property


    ''' <summary>
    ''' The single column header is created before populating so ListViewHelper.SetColumnWidths has
    ''' a column to size.
    ''' </summary>
    Private Sub FolderColumnsUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        LeftListView.Columns.Clear()
        RightListView.Columns.Clear()

        LeftListView.Columns.Add("Column", -1, HorizontalAlignment.Left)
        RightListView.Columns.Add("Column", -1, HorizontalAlignment.Left)

        populateForm()

    End Sub

    Private Sub populateForm()

        populateLeftList()
        ' Setting Checked raises CheckedChanged when the value changes. That handler clears _cols,
        ' which is already empty, and fills the right list with the defaults.
        If _cols.Count = 0 Then
            UseDefaultCheckBox.Checked = True
        Else
            populateRightList()
        End If

    End Sub

    Private Sub populateLeftList()

        Dim col As RepositoryFolderDisplayColumn
        LeftListView.Items.Clear()
        ' Get the list of all display columns.
        Dim allCols As RepositoryFolderDisplayColumnCollection = RepositoryFolderDisplayColumn.AllDisplayColums()

        ' Add the columns to the list view.
        For Each col In allCols
            LeftListView.Items.Add(createListItem(col))
        Next
        ListViewHelper.SetColumnWidths(LeftListView)

    End Sub

    Private Sub populateRightList()

        ' The defaults are only displayed, not copied into _cols. The list is disabled so they
        ' cannot be edited until the checkbox is cleared.
        If _cols.Count = 0 Then
            populateRightList(RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns)
            RightListView.Enabled = False
        Else
            populateRightList(_cols)
            RightListView.Enabled = True
        End If

    End Sub

    Private Sub populateRightList(ByVal cols As RepositoryFolderDisplayColumnCollection)

        Dim col As RepositoryFolderDisplayColumn
        RightListView.Items.Clear()

        For Each col In cols
            RightListView.Items.Add(createListItem(col))
        Next

        ListViewHelper.SetColumnWidths(RightListView)

    End Sub

    ''' <summary>
    ''' The handlers below read the column back from item.Tag, so each item must carry its column
    ''' object.
    ''' </summary>
    Private Function createListItem(ByVal col As RepositoryFolderDisplayColumn) As ListViewItem

        Dim newItem As ListViewItem
        newItem = ListViewHelper.CreateListItem(col.Text, col, 0)
        newItem.SubItems.Add(col.Text)
        Return newItem

    End Function

    Private Sub ListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
    Handles LeftListView.ItemDrag, RightListView.ItemDrag

        Try
            Dim lstView As ListView = CType(sender, ListView)
            Dim dragCols As New RepositoryFolderDisplayColumnCollection
            Dim cloneCols As New RepositoryFolderDisplayColumnCollection
            Dim col As RepositoryFolderDisplayColumn
            Dim item As ListViewItem
            For Each item In lstView.SelectedItems
                col = CType(item.Tag, RepositoryFolderDisplayColumn)
                dragCols.Add(col)
                ' The payload holds clones, so the inserted columns are new objects distinct from
                ' the ones being dragged.
                cloneCols.Add(CType(col.Clone, RepositoryFolderDisplayColumn))
            Next
            Me._draggedCols = dragCols
            ' DoDragDrop does not return until the drop completes, so _draggedCols is still set
            ' while ListView_DragDrop runs. The Finally block clears it afterwards.
            Dim de As System.Windows.Forms.DragDropEffects = lstView.DoDragDrop(cloneCols, DragDropEffects.Copy)
            Return
        Catch ex As Exception
            Return
        Finally
            Me._draggedCols = Nothing
        End Try

    End Sub

    Private Sub ListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
     Handles RightListView.DragEnter

        Try
            ' Only collection payloads are accepted, so other drag data gets no effect and cannot
            ' be dropped.
            If e.Data.GetDataPresent(GetType(RepositoryFolderDisplayColumnCollection)) Then
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub RightListView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles RightListView.DragOver

        Try

            'Select the item under the mouse.
            Dim item As ListViewItem = ListViewHelper.GetItemUnderMouse(RightListView)
            ' The item under the pointer is highlighted as the drop target. With no item there,
            ' item is Nothing; the resulting exception is swallowed and the selection is left
            ' unchanged.
            If Not RightListView.SelectedItems.Contains(item) Then
                ListViewHelper.SelectSingleItem(item.ListView, item)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
     Handles RightListView.DragDrop

        Try

            'Insert the items.
            Dim lstItem As ListViewItem = ListViewHelper.GetItemUnderMouse(RightListView)
            Dim index As Integer = 0
            ' Example: with three items, dropping two columns on the item at index 1 inserts them
            ' at 1 and 2. Dropping below all items appends them at 3.
            If lstItem Is Nothing Then
                index = RightListView.Items.Count
            Else
                index = RightListView.Items.IndexOf(lstItem)
            End If

            'Add to the column list.
            Dim cols As RepositoryFolderDisplayColumnCollection = _
             CType(e.Data.GetData(GetType(RepositoryFolderDisplayColumnCollection)), RepositoryFolderDisplayColumnCollection)
            Dim col As RepositoryFolderDisplayColumn
            For Each col In cols
                _cols.Insert(index, col)
                index += 1
            Next

            ' If the data is dragged within the same list, need to remove the dragged
            ' columns from their old place.
            If Not Me._draggedCols Is Nothing Then
                Dim dragCol As RepositoryFolderDisplayColumn
                For Each dragCol In Me._draggedCols
                    If Me._cols.IndexOf(dragCol) >= 0 Then
                        Me._cols.Remove(dragCol)
                    End If
                Next

            End If

            ' Update the display
            populateRightList()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub RightListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles RightListView.KeyDown

        Try

            ' Plain Delete removes the selection; Ctrl+Delete is ignored.
            If (Not e.Control) AndAlso (e.KeyCode = Keys.Delete) Then

                deleteDisplayColumns()

            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub DeleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click

        deleteDisplayColumns()

    End Sub

    Private Sub deleteDisplayColumns()
        Try

            Dim item As ListViewItem
            For Each item In RightListView.SelectedItems
                ' Items removed this way take _cols to empty, and the right list then falls back
                ' to showing the defaults, disabled.
                _cols.Remove(CType(item.Tag, RepositoryFolderDisplayColumn))
            Next
            populateRightList()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub UseDefaultCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseDefaultCheckBox.CheckedChanged

        Try

            Dim col As RepositoryFolderDisplayColumn
            ' When the box is checked, _cols stays empty, meaning defaults. When it is cleared,
            ' _cols is filled with the default columns so editing starts from them.
            _cols.Clear()
            If Not UseDefaultCheckBox.Checked Then
                For Each col In RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
                    _cols.Add(col)
                Next
            End If

            populateRightList()

        Catch ex As Exception
        End Try

    End Sub
End Class
