''' <summary>
''' Helpers for ListView and ListBox controls: column auto-sizing, building or updating items,
''' finding the item under the current mouse position, selection changes, keyboard select-all,
''' click-to-sort and deleting the selection. Hit-testing converts the screen mouse position to
''' client coordinates and passes it to the control's own lookup, and the selection helpers build on
''' that. Most ListView selection helpers end by calling Select on the ListView. Sorting keeps its
''' state only in the ListView's current ListViewItemSorter, which each header click replaces.
''' </summary>
Public Class ListViewHelper

    Private _lv As ListView
#Region "static"

    ' sets the width of the columns such that they are wide enough to see everything by default.
    '         this works with anchoring and dynamic resizing on the form.
    Public Shared Sub SetColumnWidths(ByVal lv As ListView)
        For Each ch As ColumnHeader In lv.Columns
            ' -2 sizes the column to fit its header text; reading Width back gives the resulting
            ' pixel width.
            ch.Width = -2
            Dim i As Integer = ch.Width
            ' -1 sizes to the widest item, and the wider of the two results is kept. For example,
            ' header 80 and content 120 keep 120, while header 120 and content 80 go back to 120.
            ch.Width = -1
            If ch.Width < i Then

                ch.Width = i
            End If
        Next
    End Sub 'setColumnWidths()

    '  I think integer - widths when the # of items is below a base threshold produce undesirable results.
    <Obsolete()> _
    Public Shared Sub SetItemWidths(ByVal lv As ListView, ByVal width As Integer)
        For Each ch As ColumnHeader In lv.Columns
            ' Every column gets the same width, and the special values -1 and -2 are passed
            ' straight through.
            ch.Width = width
        Next
    End Sub

    Public Sub New(ByVal lv As ListView)
        _lv = lv
    End Sub


    Public Shared Function CreateListItem(ByVal text As String, ByVal tag As Object) As ListViewItem
        ' An image index of -1 means no image index is set.
        Return CreateListItem(text, tag, -1)
    End Function

    Public Shared Function CreateListItem(ByVal text As String, ByVal tag As Object, ByVal imageIndex As Integer) As ListViewItem
        Return UpdateListItem(Nothing, text, tag, imageIndex)
    End Function

    Public Shared Function UpdateListItem(ByVal lvi As ListViewItem, ByVal text As String, ByVal tag As Object, ByVal imageIndex As Integer) As ListViewItem
        If lvi Is Nothing Then
            lvi = New ListViewItem
        End If
        lvi.Text = text
        lvi.Tag = tag
        ' A negative imageIndex leaves the item's current ImageIndex untouched, so updating an
        ' existing item cannot clear its image this way.
        If (imageIndex >= 0) Then
            lvi.ImageIndex = imageIndex
        End If
        Return lvi
    End Function

    Public Shared Function GetIndexUnderMouse(ByVal lv As ListView) As Integer
        Dim pt As Point = lv.PointToClient(Control.MousePosition)
        Dim lvi As ListViewItem = lv.GetItemAt(pt.X, pt.Y)
        If lvi Is Nothing Then
            ' Returns -1 when no item is under the mouse.
            Return -1
        Else
            Return lv.Items.IndexOf(lvi)
        End If
    End Function

    Public Shared Function GetItemUnderMouse(ByVal lv As ListView) As ListViewItem
        Dim pt As Point = lv.PointToClient(Control.MousePosition)
        Return lv.GetItemAt(pt.X, pt.Y)
    End Function
    Public Shared Function GetIndexUnderMouse(ByVal lb As ListBox) As Integer
        Dim pt As Point = lb.PointToClient(Control.MousePosition)
        ' IndexFromPoint returns ListBox.NoMatches (-1) when no item is at the point;
        ' GetItemUnderMouse below relies on that.
        Return lb.IndexFromPoint(pt.X, pt.Y)
    End Function

    Public Shared Function GetItemUnderMouse(ByVal lb As ListBox) As Object
        Dim index As Integer = GetIndexUnderMouse(lb)
        If index < 0 Then
            Return Nothing
        Else
            Return lb.Items(index)
        End If
    End Function


    Public Shared Function SelectItemUnderMouse(ByVal lv As ListView) As Object
        Dim lvi As ListViewItem = ListViewHelper.GetItemUnderMouse(lv)
        ' A Nothing lvi still clears the whole selection, because SelectSingleItem deselects
        ' everything except the given item.
        ListViewHelper.SelectSingleItem(lv, lvi)
        Return lvi
    End Function

    'selects the item uner the mouse on a right mouse down
    Public Shared Sub ListViewMouseDownRightClick(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs)
        ' Serves MouseDown on either a ListView or a ListBox, and uses the current mouse position
        ' rather than the event's location. It adds to an existing multi-selection rather than
        ' replacing it.
        If TypeOf sender Is ListView Then
            Dim lvi As ListViewItem = GetItemUnderMouse(DirectCast(sender, ListView))
            If lvi IsNot Nothing Then
                lvi.Selected = True
            End If
        ElseIf TypeOf sender Is ListBox Then
            Dim lb As ListBox = DirectCast(sender, ListBox)
            Dim index As Integer = ListViewHelper.GetIndexUnderMouse(lb)
            If index >= 0 Then
                lb.SetSelected(index, True)
            End If
        End If
    End Sub


    Public Shared Sub SelectAllItems(ByVal lv As ListView)
        Dim lvi As ListViewItem
        For Each lvi In lv.Items
            lvi.Selected = True
        Next
        lv.Select()
    End Sub
    Public Shared Sub DeSelectAllItems(ByVal lv As ListView)
        Dim lvi As ListViewItem
        For Each lvi In lv.Items
            lvi.Selected = False
        Next
        lv.Select()
    End Sub
    Public Shared Sub SelectSingleItem(ByVal lv As ListView, ByVal item As ListViewItem)
        Dim lvi As ListViewItem
        For Each lvi In lv.Items
            ' Only items already selected are touched, so other items see no redundant selection
            ' changes.
            If lvi.Selected AndAlso lvi IsNot item Then
                lvi.Selected = False
            End If
        Next

        ' Passing Nothing leaves no item selected.
        If item IsNot Nothing AndAlso Not item.Selected Then
            item.Selected = True
        End If

        lv.Select()
    End Sub


    Public Shared Sub SelectNearestItemAfterDelete(ByVal lv As ListView, ByVal preDeleteIndex As Integer)

        ' An empty list has nothing to select and is not given Select.
        If lv.Items.Count = 0 Then
            Exit Sub
        End If

        ' Clamps into range. For example, with 5 items, preDeleteIndex 7 selects index 4, the new
        ' last item, and -3 selects index 0.
        If preDeleteIndex < 0 Then
            preDeleteIndex = 0
        End If
        If preDeleteIndex >= lv.Items.Count Then
            preDeleteIndex = lv.Items.Count - 1
        End If

        Dim i As Integer


        For i = 0 To lv.Items.Count - 1
            ' Assigns every item, so exactly one ends up selected.
            lv.Items(i).Selected = (i = preDeleteIndex)
        Next
        lv.Select()

    End Sub

    Public Shared Sub AddListViewKeyboardSelectAllHandler(ByVal lv As ListView)
        ' Handles KeyUp, so select-all happens as the key is released and e.Handled is never set.
        AddHandler lv.KeyUp, AddressOf ListViewKeyboardSelectAllHandler
    End Sub


    Public Shared Sub ListViewKeyboardSelectAllHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim lv As ListView = DirectCast(sender, ListView)
        If e.KeyCode = Keys.A AndAlso e.Control Then
            ListViewHelper.SelectAllItems(lv)
        End If
    End Sub

    Public Shared Sub AddDefaultSortHandler(ByVal lv As ListView)
        ' Removing first keeps repeated calls from attaching the handler twice; removing a handler
        ' that is not attached does nothing.
        RemoveHandler lv.ColumnClick, AddressOf ListViewSortColumnClick
        AddHandler lv.ColumnClick, AddressOf ListViewSortColumnClick
    End Sub

    'does not specify order, just sort em...
    Private Shared Sub ListViewSortColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Dim lv As ListView = DirectCast(sender, ListView)
        Dim lvsi As ListViewSubItemSorter = New ListViewSubItemSorter(e.Column)
        If TypeOf (lv.ListViewItemSorter) Is ListViewSubItemSorter Then
            Dim lasso As ListViewSubItemSorter = CType(lv.ListViewItemSorter, ListViewSubItemSorter)
            ' Only a repeat click on the same column toggles: Descending becomes Ascending and
            ' anything else becomes Descending. A new column, or a sorter of another type, keeps
            ' the new sorter's default order.
            If lasso.SortCol = e.Column Then
                If lasso.SortOrder = SortOrder.Descending Then
                    lvsi.SortOrder = SortOrder.Ascending
                Else
                    lvsi.SortOrder = SortOrder.Descending
                End If
            End If
        End If
        ' Assigning ListViewItemSorter makes the ListView re-sort its items with the new sorter.
        lv.ListViewItemSorter = CType(lvsi, IComparer)
    End Sub

    Public Shared Sub DeleteSelectedItems(ByVal lv As ListView)
        ' Collects first and removes afterwards, because removing items while enumerating lv.Items
        ' would disturb the enumeration.
        Dim lst As New Generic.List(Of ListViewItem)

        Dim lvi As ListViewItem
        For Each lvi In lv.Items
            If lvi.Selected Then
                lst.Add(lvi)
            End If
        Next

        For Each lvi In lst
            lvi.Remove()
        Next

    End Sub
#End Region
#Region "instance"
#End Region
End Class
