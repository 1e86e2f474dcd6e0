Namespace Global.CitrusWindowsControlLib

    ''' <summary>
    ''' A RichTextBox that can be told to ignore itself for a while. Between BeginUpdate and
    ''' EndUpdate it does not repaint and raises no TextChanged or SelectionChanged, so a
    ''' highlighter can move the selection over every token and recolour it without flicker and
    ''' without its own TextChanged handler running again. Calls nest; the last EndUpdate repaints
    ''' once and puts the scroll position back where it was.
    ''' </summary>
    Public Class IgnorantRichTextBox
        Inherits System.Windows.Forms.RichTextBox

        Private Const WM_SETREDRAW As Integer = &HB
        Private Const WM_USER As Integer = &H400
        Private Const EM_GETSCROLLPOS As Integer = WM_USER + 221
        Private Const EM_SETSCROLLPOS As Integer = WM_USER + 222

        Private _updateCount As Integer
        Private _scrollPos As Point

        ''' <summary>
        ''' True between the first BeginUpdate and its matching EndUpdate.
        ''' </summary>
        Private ReadOnly Property IsUpdating() As Boolean
            Get
                Return _updateCount > 0
            End Get
        End Property

        Public Sub BeginUpdate()
            _updateCount += 1
            If _updateCount > 1 OrElse Not IsHandleCreated Then Exit Sub
            _scrollPos = getScrollPosition()
            sendMessage(WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' An EndUpdate without a BeginUpdate is ignored.
        ''' </summary>
        Public Sub EndUpdate()
            If _updateCount = 0 Then Exit Sub
            _updateCount -= 1
            If _updateCount > 0 OrElse Not IsHandleCreated Then Exit Sub
            setScrollPosition(_scrollPos)
            sendMessage(WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If IsUpdating Then Exit Sub
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            If IsUpdating Then Exit Sub
            MyBase.OnSelectionChanged(e)
        End Sub

        ''' <summary>
        ''' Messages go through the control's own window procedure, so no native call is declared;
        ''' where the platform's text box does not know a message it is simply ignored.
        ''' </summary>
        Private Function sendMessage(ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            Try
                Dim m As Message = Message.Create(Handle, msg, wParam, lParam)
                DefWndProc(m)
                Return m.Result
            Catch ex As Exception
                Return IntPtr.Zero
            End Try
        End Function

        Private Function getScrollPosition() As Point
            Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(8)
            Try
                Runtime.InteropServices.Marshal.WriteInt64(p, 0)
                sendMessage(EM_GETSCROLLPOS, IntPtr.Zero, p)
                Return New Point(Runtime.InteropServices.Marshal.ReadInt32(p, 0), Runtime.InteropServices.Marshal.ReadInt32(p, 4))
            Finally
                Runtime.InteropServices.Marshal.FreeHGlobal(p)
            End Try
        End Function

        Private Sub setScrollPosition(ByVal pt As Point)
            Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(8)
            Try
                Runtime.InteropServices.Marshal.WriteInt32(p, 0, pt.X)
                Runtime.InteropServices.Marshal.WriteInt32(p, 4, pt.Y)
                sendMessage(EM_SETSCROLLPOS, IntPtr.Zero, p)
            Finally
                Runtime.InteropServices.Marshal.FreeHGlobal(p)
            End Try
        End Sub

    End Class

End Namespace
