Imports System.Windows.Forms
Imports System.Drawing

Public Class ToolStripHelper

    ''' <summary>
    ''' Resizes the item whenever its owner lays out. The owner's event handlers keep this object
    ''' reachable after the constructor's caller drops it.
    ''' </summary>
    Private Class SpringyManager

        '<summary>The current spring</summary>
        Public Springy As IToolStripSpringyItem

        '<summary>Initialise a new instance of the SpringyManager class</summary>
        '<param name="item">The current spring</param>
        Public Sub New(ByVal item As IToolStripSpringyItem)
            '<remarks>Register the event handlers</remarks>
            Springy = item
            ' The item must already have an Owner when the handlers are attached.
            AddHandler Springy.Item.Owner.Layout, AddressOf ExpandingToolStripLayoutHandler
            AddHandler Springy.Item.Owner.LayoutCompleted, AddressOf ExpandingToolStripLayoutCompletedHandler
        End Sub

        Private Sub ExpandingToolStripLayoutHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs)
            '<summary>Expand the spring when the toolstrip layout changes</summary>
            Try
                ExpandToFillAvailableSpace(Springy)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub ExpandingToolStripLayoutCompletedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
            '<summary>Checks that the toolstrip is not in an infinite layout loop</summary>
            Try
                ' The width is set only when it differs, because setting Width starts another
                ' layout and an unconditional set would keep layout repeating.
                If ExpandedSize(Springy).Width <> Springy.Item.Width Then
                    ExpandToFillAvailableSpace(Springy)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

    Public Shared Sub ManageExpandingToolStripItem(ByVal springy As IToolStripSpringyItem)
        Dim manager As SpringyManager = New SpringyManager(springy)
    End Sub

    Private Shared Sub ExpandToFillAvailableSpace(ByVal springy As IToolStripSpringyItem)
        '<summary>Ensures the spring fills the available space of the toolstrip</summary>
        '<param name="springy">The item to expand</param>
        springy.Item.Width = ExpandedSize(springy).Width
    End Sub

    Private Shared Function ExpandedSize(ByVal springy As IToolStripSpringyItem) As Size
        '<summary>Return the size that the spring should be to fill the available room on the toolstrip</summary>
        '<param name="springy">The item to expand</param>
        '<returns>The expanded size that will fill the available room</returns>

        Dim item As ToolStripItem = springy.Item
        ' An item on the overflow, or on a vertical strip, has no row width to fill, so it keeps
        ' its default size.
        If item.IsOnOverflow Or item.Owner.Orientation = Orientation.Vertical Then
            ' Springy tool strip is either hidden on the overflow or the toolstrip is vertical
            Return springy.DefaultSize
        End If

        Dim width As Integer = item.Owner.DisplayRectangle.Width

        If item.Owner.OverflowButton.Visible Then
            ' Space must be left for the overflow button
            width = width - item.Owner.OverflowButton.Width - item.Owner.OverflowButton.Margin.Horizontal
        End If

        ' Example: display width 400, no overflow button, and two other items 50 wide with 2+2
        ' margins leave 400 - 54 - 54 = 292.
        For Each c As ToolStripItem In item.Owner.Items
            If c.IsOnOverflow Then
                Continue For
            End If

            ' This skips only when the springy object is itself the ToolStripItem that its Item
            ' returns.
            If c Is springy Then
                Continue For
            End If

            ' Subtract the width of other items in the toolstrip from the total available width
            width = width - c.Width - c.Margin.Horizontal
        Next

        ' The item is never made narrower than DefaultSize.Width.
        If width < springy.DefaultSize.Width Then
            ' If the toolstrip is so narrow that there is less room available than the springs default width, clip the item
            ' to its default width
            width = springy.DefaultSize.Width
        End If

        Return New Size(width, item.Height)

    End Function
End Class
