Namespace Global.CitrusWindowsControlLib

    ''' <summary>
    ''' A tool strip text box that stretches over the width its strip has left after the other
    ''' items. On the overflow menu, on a vertical strip or with no room left it keeps its own
    ''' preferred width.
    ''' </summary>
    Public Class ToolStripSpringTextBox
        Inherits System.Windows.Forms.ToolStripTextBox

        Public Overrides Function GetPreferredSize(ByVal constrainingSize As Size) As Size
            Dim preferred As Size = MyBase.GetPreferredSize(constrainingSize)
            Dim strip As ToolStrip = Me.Owner
            If strip Is Nothing OrElse IsOnOverflow OrElse strip.Orientation = Orientation.Vertical Then
                Return preferred
            End If

            Dim width As Integer = strip.DisplayRectangle.Width
            If strip.OverflowButton.Visible Then
                width -= strip.OverflowButton.Width + strip.OverflowButton.Margin.Horizontal
            End If

            ' Other springs on the same strip share the room equally.
            Dim springs As Integer = 0
            For Each item As ToolStripItem In strip.Items
                If item.IsOnOverflow OrElse Not item.Available Then Continue For
                If TypeOf item Is ToolStripSpringTextBox Then
                    springs += 1
                Else
                    width -= item.Width + item.Margin.Horizontal
                End If
            Next
            If springs > 1 Then width \= springs
            width -= Me.Margin.Horizontal

            If width < preferred.Width Then Return preferred
            Return New Size(width, preferred.Height)
        End Function

    End Class

End Namespace
