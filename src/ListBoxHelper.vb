''' <summary>
''' Adds check-all, uncheck-all and invert commands to a menu for a CheckedListBox, adds a Ctrl+A
''' select-all key handler to a ListBox, and trims list length. Each menu item carries its target
''' list box in Tag, so the shared handlers find the list from the sender alone. The menu and key
''' handlers swallow every exception they raise. The constructor only stores the list box.
''' </summary>
Public Class ListBoxHelper
    Public Sub New(ByVal lb As ListBox)
        _lb = lb
    End Sub

    Private _lb As ListBox
#Region "shared"


    Public Shared Sub AddItemsCheckMenuHandlers(ByVal clb As CheckedListBox, ByVal mic As Menu.MenuItemCollection)
        AddCheckAllItemsContextMenu(clb, mic)
        AddUnCheckAllItemsContextMenu(clb, mic)
        AddInvertCheckedItemsContextMenu(clb, mic)
    End Sub


    Public Shared Sub AddCheckAllItemsContextMenu(ByVal clb As CheckedListBox, ByVal mic As Menu.MenuItemCollection)
        ' The list box travels in Tag; if the Tag is later replaced, the cast in the handler fails
        ' and the click silently does nothing.
        Dim mi As New MenuItem("Check All", AddressOf CheckAllItemsContextMenuHandler)
        mi.Tag = clb
        mic.Add(mi)
    End Sub

    Public Shared Sub AddUnCheckAllItemsContextMenu(ByVal clb As CheckedListBox, ByVal mic As Menu.MenuItemCollection)
        Dim mi As New MenuItem("UnCheck All", AddressOf UnCheckAllItemsContextMenuHandler)
        mi.Tag = clb
        mic.Add(mi)
    End Sub

    Public Shared Sub AddInvertCheckedItemsContextMenu(ByVal clb As CheckedListBox, ByVal mic As Menu.MenuItemCollection)
        Dim mi As New MenuItem("Invert Selection", AddressOf InvertCheckedItemsContextMenuHandler)
        mi.Tag = clb
        mic.Add(mi)
    End Sub

    Private Shared Sub CheckAllItemsContextMenuHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim clb As CheckedListBox = DirectCast(DirectCast(sender, MenuItem).Tag, CheckedListBox)
            Dim i As Integer
            ' An empty list makes the loop body never run.
            For i = 0 To clb.Items.Count - 1
                clb.SetItemChecked(i, True)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub UnCheckAllItemsContextMenuHandler(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim clb As CheckedListBox = DirectCast(DirectCast(sender, MenuItem).Tag, CheckedListBox)
            Dim i As Integer
            ' Unchecks by index over the whole list, so the result is the same whatever was
            ' checked before.
            For i = 0 To clb.Items.Count - 1
                clb.SetItemChecked(i, False)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub InvertCheckedItemsContextMenuHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim clb As CheckedListBox = DirectCast(DirectCast(sender, MenuItem).Tag, CheckedListBox)
            Dim i As Integer
            For i = 0 To clb.Items.Count - 1
                ' Flips each item on its own; for example, checked states True, False, False
                ' become False, True, True.
                clb.SetItemChecked(i, Not clb.GetItemChecked(i))
            Next
        Catch ex As Exception
        End Try
    End Sub


    Public Shared Sub AddSelectAddKeyboardHandler(ByVal lb As ListBox)
        ' Handles KeyDown, so select-all runs as the keys go down and can mark the event handled.
        AddHandler lb.KeyDown, AddressOf SelectAddKeyboardHandler
    End Sub

    Private Shared Sub SelectAddKeyboardHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            ' Needs Ctrl held with A; other keys pass through unhandled.
            If e.KeyCode = Keys.A AndAlso e.Control Then
                Dim lb As ListBox = CType(sender, ListBox)
                Dim i As Integer

                ' In single-selection mode each call replaces the previous one, leaving only the
                ' last item selected. With SelectionMode None, SetSelected throws, the exception
                ' is swallowed and Handled stays unset.
                For i = 0 To lb.Items.Count - 1
                    lb.SetSelected(i, True)
                Next
                e.Handled = True
            End If
        Catch ex As Exception
            '   eat it
        End Try
    End Sub

    Public Shared Sub TrimItems(ByVal lb As ListBox, ByVal maxCount As Integer)
        ' Removes from the end until at most maxCount remain. For example, 7 items with maxCount 5
        ' drop the last two; a zero or negative maxCount empties the list.
        While lb.Items.Count > maxCount
            lb.Items.RemoveAt(lb.Items.Count - 1)
        End While
    End Sub
#End Region


#Region "instance"
#End Region
End Class
