''' <summary>
''' Combines the result tables of several repository objects into one table, with the user choosing
''' which source column feeds each output column. On load it builds a merger over the collection and
''' shows each source table with its columns in a tree. It binds a grid to the merger's mapping
''' table, which has one row per source table and one column per output column, and seeds it with
''' the columns every table shares. Dragging a tree column onto a grid cell, pressing Delete,
''' renaming, retyping, adding or removing columns all edit that mapping, and Generate runs the
''' merge and opens the result in an editor. Tree root index, mapping row index and collection index
''' all name the same source table, and several handlers rely on that.
''' </summary>
Public Class DatasetMergeUserControl
    Inherits System.Windows.Forms.UserControl
    Public Sub New()
        InitializeComponent()
    End Sub
    Private _rep As Repository
    Private _merge As RepositoryResultDataTableMerger
    Private _roc As RepositoryObjectCollection
    ''' <summary>
    ''' Only roc is handed on, becoming the merger's source list when the control loads; with the
    ''' parameterless constructor the merger gets Nothing as its list.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal roc As RepositoryObjectCollection)
        Me.New()

        _rep = rep
        _roc = roc
    End Sub


    ''' <summary>
    ''' The merger must exist before the tree and grid are built from it, and the type list must be
    ''' filled before the common columns are generated, because gridCellChange then selects the
    ''' current column's type in the combo box; any exception abandons the rest of the load without
    ''' notice.
    ''' </summary>
    Private Sub DatasetMergeUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me._merge = New RepositoryResultDataTableMerger(Me._roc)
            Me.buildTreeview()
            Me.ColumnsGrid.DataSource = Me._merge.ColumnMapping

            Me.DataTypeComboBox.Items.Clear()
            ' These are the types offered for an output column; Merge creates each result column
            ' with the type chosen here.
            For Each t As Type In New Type() {GetType(String), GetType(Decimal), GetType(Boolean), GetType(DateTime), GetType(Double), GetType(Char), GetType(Byte), GetType(Short), GetType(Integer), GetType(Long), GetType(SByte), GetType(Single), GetType(TimeSpan), GetType(UInt16), GetType(UInt32), GetType(UInt64)}
                Me.DataTypeComboBox.Items.Add(t)
            Next t

            Me.generateNewMergeWithCommonColumns()

        Catch ex As Exception

        End Try
    End Sub
    Private _gridTable As New DataTable

    ''' <summary>
    ''' True only while DoDragDrop runs from the tree, so the grid's DragEnter accepts only drags
    ''' that started in this tree.
    ''' </summary>
    Private DataTableTreeView_ItemDragging As Boolean

    Private Sub populateColumnListBox(ByVal lb As ListBox, ByVal dt As DataTable)
        lb.Items.Clear()

        Dim col As DataColumn
        For Each col In dt.Columns
            lb.Items.Add(col)
        Next

    End Sub
    Private Sub TablesListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Builds one root per source table, tagged with its DataTable, and under it one child per
    ''' column, tagged with the DataColumn and labelled with caption and type name; child order
    ''' follows column order, which gridCellChange relies on when it finds a child by IndexOf.
    ''' </summary>
    Private Sub buildTreeview()

        Try
            Me.DataTableTreeView.Nodes.Clear()

            Dim i As Integer
            For i = 0 To Me._merge.DataTables.Count - 1
                Dim dt As DataTable = Me._merge.DataTableResult(i)


                ' Description and table are both read at index i, so the root's position matches
                ' the mapping row of the same table.
                Dim rootNode As TreeNode = TreeViewHelper.CreateTreeNode(Me._roc(i).Description, dt, ImageType.Table)

                Dim col As DataColumn
                For Each col In dt.Columns
                    Dim textAndType As String = col.Caption & " " & col.DataType.Name

                    Dim colNode As TreeNode = TreeViewHelper.CreateTreeNode(textAndType, col, ImageType.Column)
                    rootNode.Nodes.Add(colNode)
                Next

                Me.DataTableTreeView.Nodes.Add(rootNode)
            Next

            Me.DataTableTreeView.ExpandAll()

        Catch ex As Exception

        End Try
    End Sub



    Private Sub AddColumnMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnMenuItem.Click
        Dim draggedOutput As TreeNode
        Try
            draggedOutput = Me.DataTableTreeView.SelectedNode
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Maps a tree selection to a grid row: a column node is replaced by its parent table node, and
    ''' that root's position becomes the row, so any column under the third root selects row 2.
    ''' </summary>
    Private Sub DataTableTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTableTreeView.AfterSelect
        Try
            Dim selectedNode As TreeNode = Me.DataTableTreeView.SelectedNode


            ' The tree has only two levels, so one step up always reaches a root.
            If Not selectedNode.Parent Is Nothing Then selectedNode = selectedNode.Parent


            Dim index As Integer = selectedNode.TreeView.Nodes.IndexOf(selectedNode)

            Me.ColumnsGrid.Row = index
            Me.ColumnsGrid.SelectedRows.Clear()
            Me.ColumnsGrid.SelectedRows.Add(index)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only column nodes start a drag, and the DataColumn itself is the payload so the drop handler
    ''' can find its source table through dc.Table.
    ''' </summary>
    Private Sub DataTableTreeView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles DataTableTreeView.ItemDrag
        Try

            Me.DataTableTreeView_ItemDragging = True

            Dim selectedTreeNode As TreeNode = CType(e.Item, TreeNode)

            If TypeOf selectedTreeNode.Tag Is DataColumn Then
                Me.DataTableTreeView.DoDragDrop(selectedTreeNode.Tag, DragDropEffects.Link)
            End If
        Catch ex As Exception

        Finally
            ' DoDragDrop returns only when the drag ends, so the flag is cleared after the drop
            ' has been handled.
            Me.DataTableTreeView_ItemDragging = False
        End Try
    End Sub
    Private Sub ColumnsGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnsGrid.Click
    End Sub
    Private Sub ColumnsGrid_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles ColumnsGrid.RowColChange
        Me.gridCellChange()
    End Sub
    ''' <summary>
    ''' Syncs the editor controls and the tree to the current grid cell; grid column k is output
    ''' column k because the mapping columns and the output list are kept in the same order.
    ''' </summary>
    Private Sub gridCellChange()
        Try

            Dim colIndex As Integer = Me.ColumnsGrid.Col

            Dim oc As RepositoryResultDataTableMerger.OutputColumn = Me._merge.Column(colIndex)

            ' Both assignments raise their controls' change handlers, which write the same type
            ' and name back to this column, so the name handler finds no change.
            Me.DataTypeComboBox.SelectedItem = oc.Type
            Me.ColumnNameTextBox.Text = oc.Name

            Dim rowIndex As Integer = Me.ColumnsGrid.Row
            Dim mapTable As DataTable = Me._merge.ColumnMapping
            ' An empty cell leaves the tree selection as it was; a name no longer in the table
            ' gives IndexOf -1, the node lookup throws and the catch ignores it.
            If Not mapTable.Rows(rowIndex).IsNull(colIndex) Then
                Dim sourceColumnName As String = CType(mapTable.Rows(rowIndex).Item(colIndex), String)

                Dim sourceColumnIndex As Integer = Me._merge.DataTableResult(rowIndex).Columns.IndexOf(sourceColumnName)
                Me.DataTableTreeView.SelectedNode = Me.DataTableTreeView.Nodes(rowIndex).Nodes(sourceColumnIndex)
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Drags from elsewhere keep the default effect of None, so they cannot be dropped on the grid.
    ''' </summary>
    Private Sub ColumnsGrid_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ColumnsGrid.DragEnter
        If Me.DataTableTreeView_ItemDragging Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub
    ''' <summary>
    ''' The drop row is not used: the column name goes into the row of the table the dragged column
    ''' belongs to, in the output column under the pointer, so dropping table 2's column on any row
    ''' of output column 1 sets row 2, column 1.
    ''' </summary>
    Private Sub ColumnsGrid_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ColumnsGrid.DragDrop
        Try

            Dim loc As Point = Me.ColumnsGrid.PointToClient(New Point(e.X, e.Y))
            Dim rowIndex As Integer
            Dim colIndex As Integer
            If Me.ColumnsGrid.CellContaining(loc.X, loc.Y, rowIndex, colIndex) Then
                If e.Data.GetDataPresent(GetType(DataColumn)) Then
                    Dim dc As DataColumn = CType(e.Data.GetData(GetType(DataColumn)), DataColumn)


                    Dim r As RepositoryObject
                    Dim i As Integer
                    For Each r In Me._roc
                        ' i counts collection entries from zero, and the match is by reference, so
                        ' it needs Result to return the same table object the tree node carries.
                        If Me._merge.DataTableResult(i) Is dc.Table Then
                            Me._merge.ColumnMapping.Rows(i).Item(colIndex) = dc.ColumnName
                        End If
                        i += 1
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clearing a cell to DBNull tells Merge that this table feeds nothing to that output column,
    ''' so its rows leave the column null.
    ''' </summary>
    Private Sub ColumnsGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ColumnsGrid.KeyUp
        Try
            If e.KeyCode = Keys.Delete Then
                Me._merge.ColumnMapping.Rows(Me.ColumnsGrid.Row).Item(Me.ColumnsGrid.Col) = DBNull.Value
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the output column's type changes; mapping cells stay String, and the new type takes
    ''' effect at the next Merge.
    ''' </summary>
    Private Sub DataTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataTypeComboBox.SelectedIndexChanged
        Try
            Dim colIndex As Integer = Me.ColumnsGrid.Col

            Dim oc As RepositoryResultDataTableMerger.OutputColumn = Me._merge.Column(colIndex)

            oc.Type = CType(Me.DataTypeComboBox.SelectedItem, Type)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on every keystroke, so both names change letter by letter; emptying the box fails in
    ''' the mapping rename, because a column in a table needs a name, and the catch leaves both
    ''' unchanged.
    ''' </summary>
    Private Sub ColumnNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnNameTextBox.TextChanged
        Try
            Dim colName As String = Me.ColumnNameTextBox.Text
            Dim colIndex As Integer = Me.ColumnsGrid.Col

            If Me._merge.Column(colIndex).Name <> colName Then
                ' RemoveOutputColumn finds the mapping column by name, so both names must change
                ' together. The mapping column goes first: a name another column holds throws
                ' there and leaves both unchanged.
                Me._merge.ColumnMapping.Columns(colIndex).ColumnName = colName
                Me._merge.Column(colIndex).Name = colName
                Me.ColumnsGrid.Rebind(False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DeleteColumnLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteColumnLabel.Click
        Try
            Me.deleteOutputColumn()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removing the output column from the list and the mapping together shifts every later column
    ''' left in both, keeping them aligned; any exception reaches the caller's catch.
    ''' </summary>
    Private Sub deleteOutputColumn()
        Dim colIndex As Integer = Me.ColumnsGrid.Col


        Me._merge.RemoveOutputColumn(Me._merge.Column(colIndex))
        Me.ColumnsGrid.Rebind(False)

    End Sub
    ''' <summary>
    ''' A table node carries a DataTable, so the cast throws and nothing is added when a table
    ''' rather than a column is selected.
    ''' </summary>
    Private Sub AddNewColumnMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewColumnMenuItem.Click

        Try
            Dim draggedOutput As TreeNode = Me.DataTableTreeView.SelectedNode
            Dim dc As DataColumn = CType(draggedOutput.Tag, DataColumn)

            AddDataColumn(dc)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub AddCommonColumnsLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AddCommonColumnsLinkLabel.LinkClicked
        Me.generateNewMergeWithCommonColumns()
    End Sub
    ''' <summary>
    ''' Clears the mapping, regenerates it, rebinds the grid to show it and then resyncs the editor
    ''' controls to the current cell.
    ''' </summary>
    Private Sub generateNewMergeWithCommonColumns()
        Me._merge.RemoveAllOutputColumns()
        Me.generateCommonColumns()
        Me.ColumnsGrid.Rebind(False)
        Me.gridCellChange()
    End Sub
    ''' <summary>
    ''' Counts in how many tables each column name appears and makes an output column for each name
    ''' found in all of them, mapped to that name in every row; with tables (Id, Name) and (Id,
    ''' Total), only Id reaches a count of 2 and is added.
    ''' </summary>
    Private Sub generateCommonColumns()

        Try
            Dim hash As New Collections.Specialized.ListDictionary
            Dim tableCount As Integer = 0
            Dim i As Integer
            For i = 0 To Me._merge.DataTables.Count - 1
                Dim t As DataTable = Me._merge.DataTableResult(i)

                For Each c As DataColumn In t.Columns
                    Dim columnName As String = c.ColumnName

                    If hash.Contains(columnName) Then
                        hash(columnName) = CInt(hash(columnName)) + 1
                    Else
                        hash(columnName) = 1
                    End If
                Next

                tableCount += 1
            Next

            ' ListDictionary keeps insertion order, so the new output columns follow the order in
            ' which names were first seen, starting with the first table's columns.
            Dim entries(hash.Count - 1) As Collections.DictionaryEntry
            hash.CopyTo(entries, 0)
            For Each entry As Collections.DictionaryEntry In entries
                If CType(entry.Value, Integer) = tableCount Then
                    Dim commonColumnName As String = CType(entry.Key, String)

                    Dim outputColumn As New RepositoryResultDataTableMerger.OutputColumn
                    outputColumn.Name = commonColumnName
                    ' The type comes from the first table only, even when other tables hold the
                    ' same name with another type.
                    outputColumn.Type = Me._merge.DataTableResult(0).Columns(commonColumnName).DataType

                    Me._merge.AddOutputColumn(outputColumn)

                    ' The first AddOutputColumn has already created one row per table, so the new,
                    ' last mapping column can be filled in each of them.
                    Dim newColumnIndex As Integer = Me._merge.ColumnMapping.Columns.Count - 1

                    Dim newRow As DataRow
                    For Each newRow In Me._merge.ColumnMapping.Rows
                        newRow.Item(newColumnIndex) = commonColumnName
                    Next

                End If

            Next
        Catch ex As Exception

        End Try

    End Sub
    Private Sub AddNewColumnLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AddNewColumnLinkLabel.LinkClicked
        AddDefaultNewColumn()
    End Sub
    ''' <summary>
    ''' Creates the output column with the source column's name and type but leaves every mapping
    ''' cell for it empty; a name already in the mapping throws.
    ''' </summary>
    Private Sub AddDataColumn(ByVal dc As DataColumn)
        Dim outputColumn As New RepositoryResultDataTableMerger.OutputColumn
        outputColumn.Name = dc.ColumnName
        outputColumn.Type = dc.DataType

        Me._merge.AddOutputColumn(outputColumn)

    End Sub
    ''' <summary>
    ''' The default name is made unique against the mapping table, so a repeated add does not fail
    ''' on a duplicate name; its cells stay empty until columns are dragged in.
    ''' </summary>
    Private Sub AddDefaultNewColumn()
        Try
            Dim column As New RepositoryResultDataTableMerger.OutputColumn
            Dim uniqueColName As String = DatasetHelper.SuffixDuplicateColumnName(Me._merge.ColumnMapping, "Column")


            column.Name = uniqueColName
            column.Type = GetType(String)
            Me._merge.AddOutputColumn(column)

            Me.ColumnsGrid.Rebind(False)
            Me.gridCellChange()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The checkbox is copied into the merger before merging; a failed Merge is logged inside it
    ''' and then ignored here, so nothing opens.
    ''' </summary>
    Private Sub GenerateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateButton.Click
        Try
            Me._merge.AddCreationDateColumn = AddExecuteDateCheckBox.Checked


            Dim mergedTable As DataTable = Me._merge.Merge
            mergedTable.AcceptChanges()
            Dim ds As New AnonimousDataset(mergedTable)

            ' An empty description box keeps whatever description the new dataset already has.
            If Not Me.DescriptionTextBox.Text = "" Then
                ds.Description = Me.DescriptionTextBox.Text
            End If

            EditorFormFactory.OpenDefaultEditor(ds)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps two parallel structures: the output column list, and a mapping table whose column k
    ''' belongs to output column k and whose row i holds, for source table i, the name of the source
    ''' column feeding each output column, or DBNull for none.
    ''' </summary>
    Public Class RepositoryResultDataTableMerger
        Public Class OutputColumn
            Public Name As String
            Public Type As Type
            Public SourceColumnName As New System.Collections.Specialized.StringCollection
        End Class

        ''' <summary>
        ''' Every mapping column is String, holding source column names rather than data.
        ''' </summary>
        Public ColumnMapping As New DataTable
        Private Columns As New ArrayList
        Public DataTables As New RepositoryObjectCollection
        Public Sub New(ByVal rhc As RepositoryObjectCollection)
            DataTables = rhc
        End Sub
        ''' <summary>
        ''' Indexes the output list by position; an index past its end throws.
        ''' </summary>
        Default Public Property Column(ByVal i As Integer) As OutputColumn
            Get
                Return CType(Columns.Item(i), OutputColumn)
            End Get
            Set(ByVal Value As OutputColumn)
                Me.Columns.Item(i) = Value
            End Set
        End Property
        ''' <summary>
        ''' Rows are created only when the first column appears, one per source table, and later
        ''' columns add empty cells to those rows.
        ''' </summary>
        Public Sub AddOutputColumn(ByVal oc As OutputColumn)

            ' A name the mapping already holds throws here, before the output list changes.
            Dim col As DataColumn = Me.ColumnMapping.Columns.Add(oc.Name, GetType(String))
            Me.Columns.Add(oc)

            If Me.ColumnMapping.Columns.Count = 1 Then

                For i As Integer = 0 To Me.DataTables.Count - 1
                    Dim nr As DataRow = Me.ColumnMapping.NewRow
                    Me.ColumnMapping.Rows.Add(nr)
                Next
            End If

        End Sub
        ''' <summary>
        ''' The list entry is removed by reference and the mapping column by name, so a mapping
        ''' column whose name no longer matches the output column's name cannot be found.
        ''' </summary>
        Public Sub RemoveOutputColumn(ByVal oc As OutputColumn)
            Me.Columns.Remove(oc)
            Me.ColumnMapping.Columns.Remove(oc.Name)

        End Sub
        ''' <summary>
        ''' Rows are cleared too, so the next AddOutputColumn recreates one row per table.
        ''' </summary>
        Public Sub RemoveAllOutputColumns()
            Me.Columns.Clear()
            Me.ColumnMapping.Rows.Clear()
            Me.ColumnMapping.Columns.Clear()

        End Sub


        ''' <summary>
        ''' Each repository object is cast to IRepositoryObjectResult, so an object that does not
        ''' implement it throws here.
        ''' </summary>
        Public ReadOnly Property DataTableResult(ByVal i As Integer) As DataTable
            Get
                Dim ro As RepositoryObject = Me.DataTables(i)
                Dim iro As IRepositoryObjectResult = CType(ro, IRepositoryObjectResult)

                Return iro.Result
            End Get
        End Property
        ''' <summary>
        ''' When set, Merge adds a created_date column after the output columns and fills it with
        ''' each source object's CreationDate; an output column already using that name makes Merge
        ''' fail.
        ''' </summary>
        Public AddCreationDateColumn As Boolean
        ''' <summary>
        ''' For each source table, Merge resolves every output column to a source column index once
        ''' and then copies every live row; with mapping row ("Id", DBNull) and source columns
        ''' (Name, Id) the indexes are (1, -1), so each row copies Id into result column 0 and
        ''' leaves column 1 null.
        ''' </summary>
        Public Function Merge() As DataTable
            Try

                Dim result As New DataTable


                Dim oc As OutputColumn
                For Each oc In Columns
                    result.Columns.Add(oc.Name, oc.Type)
                Next oc

                Dim creationDateColumn As DataColumn = Nothing
                If AddCreationDateColumn Then
                    creationDateColumn = result.Columns.Add("created_date", GetType(DateTime))
                End If
                ' The index array is refilled for each table; -1 marks an empty cell or a name the
                ' table does not contain, since IndexOf returns -1.
                Dim columnResultIndex(Me.Columns.Count - 1) As Integer

                Dim i As Integer
                For i = 0 To Me.DataTables.Count - 1
                    Dim ro As RepositoryObject = CType(Me.DataTables(i), RepositoryObject)

                    Dim creationDate As DateTime = ro.CreationDate

                    Dim dt As DataTable = Me.DataTableResult(i)

                    Dim columnCollectionIndex As Integer
                    For columnCollectionIndex = 0 To Me.Columns.Count - 1
                        If Me.ColumnMapping.Rows(i).IsNull(columnCollectionIndex) Then
                            columnResultIndex(columnCollectionIndex) = -1
                        Else

                            Dim sourceColumnName As String = CType(Me.ColumnMapping.Rows(i).Item(columnCollectionIndex), String)
                            columnResultIndex(columnCollectionIndex) = dt.Columns.IndexOf(sourceColumnName)
                        End If
                    Next


                    Dim r As DataRow
                    For Each r In dt.Rows
                        ' Deleted rows are skipped, since reading their current values throws.
                        If Not (r.RowState = DataRowState.Detached OrElse r.RowState = DataRowState.Deleted) Then
                            Dim logEntryCount As Integer = 0


                            Dim nr As DataRow = result.NewRow

                            Dim columnIndex As Integer
                            For columnIndex = 0 To Me.Columns.Count - 1
                                ' A value that cannot be stored in the output column's type, such
                                ' as text in an Integer column, leaves that cell null rather than
                                ' dropping the row.
                                Try

                                    Dim sourceColumnValueIndex As Integer = columnResultIndex(columnIndex)

                                    If sourceColumnValueIndex >= 0 Then
                                        If Not r.IsNull(sourceColumnValueIndex) Then
                                            Dim c As Object = r.Item(sourceColumnValueIndex)
                                            nr.Item(columnIndex) = c
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Next

                            If Not creationDateColumn Is Nothing Then
                                nr.Item(creationDateColumn) = creationDate
                            End If
                            result.Rows.Add(nr)

                            logEntryCount += 1
                        End If
                    Next
                Next

                ' Every added row becomes Unchanged before the table is returned.
                result.AcceptChanges()
                Return result
            Catch ex As Exception
                ' The failure is logged before it is rethrown, so a caller that swallows it still
                ' leaves a trace.
                TraceLog.Log(ex)

                Throw ex
            End Try

        End Function
    End Class


End Class
