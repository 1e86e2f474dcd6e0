' Wraps one child control in a frame that is BorderSize pixels larger on every side, paints that
' frame, and makes its edges act as native window resize handles by answering hit-test messages.
' Sizes are kept in step both ways: a child resize grows the frame through resizeToFitChild, and a
' frame resize shrinks the child through ControlFrame_Resize, with ItWasMe stopping the second
' handler from echoing back. Loaded keeps frame resizes from reaching the child until the
' constructor has finished. WM_GETMINMAXINFO applies minimum and maximum sizes derived from the
' child, and ResizeComplete is raised when a resize drag ends or on mouse-up.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

''' <summary>
''' A class implementing a very thin, pretty sizing border for controls
''' </summary>
Public Class ControlResizeBorder
    'resize border around their child control.  Mouse behaviour not tested
    Public ChildControl As Control
    ''' <summary>
    ''' Set only as the constructor's last step, so the Resize events caused by setting Size and
    ''' MinimumSize there return early.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' The constructor derives MinimumSize and MaximumSize from this value, so changing it
    ''' afterwards does not update those limits.
    ''' </summary>
    Public BorderSize As Integer = 4

    Private BorderOuterBrush As New SolidBrush(SystemColors.AppWorkspace)

    Private BorderInnerBrush As New SolidBrush(SystemColors.Control)

    Private _outerEdgeColour As Color = SystemColors.AppWorkspace

    Private _innerEdgeColour As Color = SystemColors.Control

    Const HTCAPTION As Integer = 2
    Const HTLEFT As Integer = 10
    Const HTRIGHT As Integer = 11
    Const HTTOP As Integer = 12
    Const HTTOPLEFT As Integer = 13
    Const HTTOPRIGHT As Integer = 14
    Const HTBOTTOM As Integer = 15
    Const HTBOTTOMLEFT As Integer = 16
    Const HTBOTTOMRIGHT As Integer = 17


    Const WM_NCHITTEST As Integer = &H84
    Const WM_EXITSIZEMOVE As Integer = 562
    Const WM_GETMINMAXINFO As Integer = &H24

    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure
    ''' <summary>
    ''' Field order must match the native layout, because WndProc reads this structure from LParam
    ''' and writes it back there.
    ''' </summary>
    Private Structure MINMAXINFO
        Dim ptReserved As POINTAPI
        Dim ptMaxSize As POINTAPI
        Dim ptMaxPosition As POINTAPI
        Dim ptMinTrackSize As POINTAPI
        Dim ptMaxTrackSize As POINTAPI
    End Structure

    Sub New(ByVal child As Control)
        MyBase.New()
        InitializeComponent()

        ChildControl = child
        resizeToFitChild()
        ' A child minimum of 100x50 with BorderSize 4 gives a frame minimum of 108x58; with no
        ' child minimum the frame can shrink to the 8x8 border alone.
        If Not child.MinimumSize.IsEmpty Then
            Dim sz As Size = ChildControl.MinimumSize
            sz.Width = sz.Width + BorderSize * 2
            sz.Height = sz.Height + BorderSize * 2
            MinimumSize = sz
        Else
            MinimumSize = New Size(BorderSize * 2, BorderSize * 2)
        End If
        If Not child.MaximumSize.IsEmpty Then
            Dim size As Drawing.Size = ChildControl.MaximumSize
            size.Width = size.Width + BorderSize * 2
            size.Height = size.Height + BorderSize * 2
            Me.MaximumSize = size
        End If
        AddHandler ChildControl.Resize, AddressOf ChildControl_Resize
        ChildControl.Location = New Point(BorderSize, BorderSize)
        Controls.Add(child)
        BackColor = SystemColors.Control
        Loaded = True
    End Sub

    Private Sub resizeToFitChild()
        Dim sz As Size = ChildControl.Size
        sz.Width = sz.Width + BorderSize * 2
        sz.Height = sz.Height + BorderSize * 2
        Size = sz

    End Sub

    Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size

        Dim size As Size = ChildControl.GetPreferredSize(proposedSize)

        Dim sz As Size = New Size(size.Width + BorderSize * 2, size.Height + BorderSize * 2)

        Return sz
    End Function

    ''' <summary>
    ''' The outer colour fills the whole area, the inner colour then covers the four edge strips,
    ''' and a quarter circle of inner colour fills each corner square, so the outer colour shows
    ''' only outside the rounded corners.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.FillRectangle(BorderOuterBrush, 0, 0, Width, Height)

        For Each r As Rectangle In clockwiseBorders()
            e.Graphics.FillRectangle(BorderInnerBrush, r)
        Next r

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        'For corners that need to have edge colour, this needs to be done
        Dim angle As Integer = 180

        For Each r As Rectangle In clockwiseCorners()
            ' Starting at 180 and adding 90 per corner gives 180-270 for top left, 270-360 for top
            ' right, 0-90 for bottom right (360 Mod 360) and 90-180 for bottom left.
            e.Graphics.FillPie(BorderInnerBrush, r, angle Mod 360, 90)
            angle = angle + 90
        Next r

    End Sub

    ''' <summary>
    ''' The four edge strips between the corners, clockwise from the top.
    ''' </summary>
    Private Function clockwiseBorders() As Rectangle()
        Dim b As Integer = BorderSize
        Return New Rectangle() { _
            New Rectangle(b, 0, Width - 2 * b, b), _
            New Rectangle(Width - b, b, b, Height - 2 * b), _
            New Rectangle(b, Height - b, Width - 2 * b, b), _
            New Rectangle(0, b, b, Height - 2 * b)}
    End Function

    ''' <summary>
    ''' For each corner, clockwise from the top left, the bounds of a circle of radius BorderSize
    ''' centred on the inner corner; OnPaint fills the quarter of it that lies in the corner.
    ''' </summary>
    Private Function clockwiseCorners() As Rectangle()
        ' With BorderSize 4 each bounding square is 8x8, so its circle is centred 4 pixels in from
        ' both edges.
        Dim d As Integer = 2 * BorderSize
        Return New Rectangle() { _
            New Rectangle(0, 0, d, d), _
            New Rectangle(Width - d, 0, d, d), _
            New Rectangle(Width - d, Height - d, d, d), _
            New Rectangle(0, Height - d, d, d)}
    End Function

    Public Property OuterEdgeColour() As Color
        Get
            Return _outerEdgeColour
        End Get
        Set(ByVal Value As Color)
            _outerEdgeColour = Value
            ' The old brush is disposed before it is replaced; the Disposed handler frees
            ' whichever brushes are current.
            BorderOuterBrush.Dispose()
            BorderOuterBrush = New SolidBrush(Value)
        End Set
    End Property


    Public Property InnerEdgeColour() As Color
        Get
            Return _innerEdgeColour
        End Get
        Set(ByVal Value As Color)
            _innerEdgeColour = Value
            BorderInnerBrush.Dispose()
            BorderInnerBrush = New SolidBrush(Value)
        End Set
    End Property

    Private Sub ControlResizeBorder_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        BorderOuterBrush.Dispose()
        BorderInnerBrush.Dispose()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_NCHITTEST Then 'nc hit test
            Dim pos As Point
            ' The low 32 bits of LParam hold screen coordinates; the Point(Int32) constructor
            ' takes the low 16 bits as x and the high 16 bits as y, both signed.
            pos = New Point(BitConverter.ToInt32(BitConverter.GetBytes(m.LParam.ToInt64()), 0))
            pos = PointToClient(pos)
            ' Corners are tested before plain edges so a point in a corner square gets the
            ' diagonal code. With BorderSize 4 and Width 108, (2,1) gives HTTOPLEFT, (50,1) gives
            ' HTTOP and (105,50) gives HTRIGHT; the comparisons are strict, so x = 104 reaches the
            ' base handler.
            If pos.X < BorderSize AndAlso pos.Y < BorderSize Then
                m.Result = CType(HTTOPLEFT, IntPtr)
            ElseIf pos.X > Width - BorderSize AndAlso pos.Y < BorderSize Then
                m.Result = CType(HTTOPRIGHT, IntPtr)
            ElseIf pos.Y < BorderSize Then
                m.Result = CType(HTTOP, IntPtr)
            ElseIf pos.X < BorderSize AndAlso pos.Y > Height - BorderSize Then
                m.Result = CType(HTBOTTOMLEFT, IntPtr)
            ElseIf pos.X > Width - BorderSize AndAlso pos.Y > Height - BorderSize Then
                m.Result = CType(HTBOTTOMRIGHT, IntPtr)
            ElseIf pos.Y > Height - BorderSize Then
                m.Result = CType(HTBOTTOM, IntPtr)
            ElseIf pos.X < BorderSize Then
                m.Result = CType(HTLEFT, IntPtr)
            ElseIf pos.X > Width - BorderSize Then
                m.Result = CType(HTRIGHT, IntPtr)
            Else
                MyBase.WndProc(m)
            End If
        ElseIf m.Msg = WM_GETMINMAXINFO Then
            Dim mmi As MINMAXINFO
            ' The structure is copied out, its minimum track size overwritten, then written back
            ' over the original memory.
            mmi = CType(m.GetLParam(GetType(MINMAXINFO)), MINMAXINFO)
            mmi.ptMinTrackSize.x = MinimumSize.Width
            mmi.ptMinTrackSize.y = MinimumSize.Height
            'if there's a max size then use it too
            If Not (MaximumSize.Width = 0 And MaximumSize.Height = 0) Then
                mmi.ptMaxTrackSize.x = MaximumSize.Width
                mmi.ptMaxTrackSize.y = MaximumSize.Height
            End If
            Marshal.StructureToPtr(mmi, m.LParam, True)
        ElseIf m.Msg = WM_EXITSIZEMOVE Then
            ' Windows sends this when its move or resize loop ends, which marks the end of a
            ' border drag.
            RaiseEvent ResizeComplete(Me, New EventArgs)
            m.Result = IntPtr.Zero ' not sure if this is necessary
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    'Event fired when the control has finished being resized
    Public Event ResizeComplete(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Raised on every mouse-up over the frame, whether or not a resize took place.
    ''' </summary>
    Private Sub ControlFrame_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        RaiseEvent ResizeComplete(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' True only while ControlFrame_Resize sets the child's size, so the child's own Resize event
    ''' does not resize the frame again.
    ''' </summary>
    Dim ItWasMe As Boolean
    Private Sub ChildControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not ItWasMe Then
            resizeToFitChild()
        End If

    End Sub

    ''' <summary>
    ''' A frame of 208x108 with BorderSize 4 gives a child of 200x100; Invalidate repaints the
    ''' border at its new size.
    ''' </summary>
    Private Sub ControlFrame_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not Loaded Then Return
        ItWasMe = True
        Dim sz As Size = Me.Size
        sz.Width = sz.Width - 2 * BorderSize
        sz.Height = sz.Height - 2 * BorderSize
        ChildControl.Size = sz

        Invalidate()
        ItWasMe = False
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' The child is refreshed as well so both repaint together.
        ChildControl.Refresh()
    End Sub
End Class
