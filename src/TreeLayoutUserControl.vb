''' <summary>
''' Arranges a tree of hosted controls and draws curved connectors from each parent to its children.
''' TreeLayoutNode wraps one control and holds both its output position and the scratch values used
''' during layout. TreeLayout.Layout runs four steps in order: a bottom-up pass that sets sibling
''' offsets and pushes neighbouring subtrees apart, a sum of the extent of each level, a top-down
''' pass that adds up offsets into X and Y, and a last pass that moves everything so no coordinate
''' is negative. Refresh suspends events, runs the layout, adds and removes hosted controls to match
''' the visible nodes, places them with the scroll offset, then draws the curves. Resizing any node
''' control schedules a single Refresh for the next Application.Idle, and the menu items switch the
''' flow direction and raise an event.
''' </summary>
Public Class TreeLayoutUserControl

    ''' <summary>
    ''' Prelim, Modifier, Ancestor, Thread, Change and Shift are scratch values that FirstWalk
    ''' resets and rewrites on every layout; only X and Y are read afterwards by the control.
    ''' </summary>
    Public Class TreeLayoutNode
        Public Parent As TreeLayoutNode
        Public Description As String
        ''' <summary>
        ''' Layout-space pixel position after normalisation and Location are applied; showControls
        ''' adds the scroll offset on top.
        ''' </summary>
        Public X As Integer, Y As Integer
        ''' <summary>
        ''' Prelim is the node's start along the sibling axis relative to its ancestors' summed
        ''' Modifier; Modifier is added to the positions of every descendant in SecondWalk.
        ''' </summary>
        Public Prelim As Single, Modifier As Single
        Public Control As Control
        Public Nodes As New List(Of TreeLayoutNode)
        Public IsCollapsed As Boolean
        Public Ancestor As TreeLayoutNode
        Public DefaultAncestor As TreeLayoutNode
        ''' <summary>
        ''' Points to the next node on a subtree contour when this node has no children, so contour
        ''' walks can continue past a shallow subtree.
        ''' </summary>
        Public Thread As TreeLayoutNode
        ''' <summary>
        ''' Deferred movement recorded by MoveSubtree and spread across intermediate siblings by
        ''' ExecuteShifts.
        ''' </summary>
        Public Change As Single, Shift As Single

        Public Sub New(ByVal parentNode As TreeLayoutNode, ByVal c As Control)
            Me.Parent = parentNode
            Me.Control = c
        End Sub

        ''' <summary>
        ''' Returns Nothing for the root, so callers such as MoveSubtree must only pass non-root
        ''' nodes.
        ''' </summary>
        Public Function Siblings() As List(Of TreeLayoutNode)
            If Me.Parent Is Nothing Then Return Nothing
            Return Me.Parent.Nodes
        End Function
        Public ReadOnly Property LeftMostChild() As TreeLayoutNode
            Get
                If Me.Nodes.Count > 0 Then Return Me.Nodes(0)
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property RightMostChild() As TreeLayoutNode
            Get
                If Me.Nodes.Count > 0 Then Return Me.Nodes(Me.Nodes.Count - 1)
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Can return the node itself when it is the first child.
        ''' </summary>
        Public ReadOnly Property LeftMostSibling() As TreeLayoutNode
            Get
                If Me.Parent Is Nothing Then Return Nothing
                Return Me.Parent.Nodes(0)
            End Get
        End Property
        Public ReadOnly Property LeftSibling() As TreeLayoutNode
            Get
                If Me.Parent Is Nothing Then Return Nothing
                Dim i As Integer = Parent.Nodes.IndexOf(Me)
                If i > 0 Then Return Parent.Nodes(i - 1)
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property RightSibling() As TreeLayoutNode
            Get
                If Me.Parent Is Nothing Then Return Nothing
                Dim i As Integer = Parent.Nodes.IndexOf(Me)
                If i < Parent.Nodes.Count - 1 Then Return Parent.Nodes(i + 1)
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Depth-first search of this node's subtree; returns Nothing when tln is this node itself
        ''' or is not below it.
        ''' </summary>
        Public Function FindParentOf(ByVal tln As TreeLayoutNode) As TreeLayoutNode
            If Me.Nodes.Contains(tln) Then Return Me
            For Each t As TreeLayoutNode In Me.Nodes
                Dim r As TreeLayoutNode = t.FindParentOf(tln)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Counts the node itself, so the root has depth 1 and its children 2.
        ''' </summary>
        Public ReadOnly Property Depth() As Integer
            Get
                Dim tln As TreeLayoutNode = Me
                Dim c As Integer = 0
                While tln IsNot Nothing
                    c += 1
                    tln = tln.Parent
                End While
                Return c
            End Get
        End Property

        Public ReadOnly Property ChildCount() As Integer
            Get
                ' A collapsed node reports no children, which makes FirstWalk place it like a
                ' leaf.
                If Me.IsCollapsed Then Return 0
                Return Me.Nodes.Count
            End Get
        End Property

        ''' <summary>
        ''' Steps one level down the left contour: the first child if there is one, otherwise the
        ''' thread.
        ''' </summary>
        Public ReadOnly Property NextLeft() As TreeLayoutNode
            Get
                If Nodes.Count > 0 Then
                    Return Nodes(0)
                Else
                    Return Thread
                End If
            End Get
        End Property

        Public ReadOnly Property NextRight() As TreeLayoutNode
            Get
                If Nodes.Count > 0 Then
                    Return Nodes(Nodes.Count - 1)
                Else
                    Return Thread
                End If
            End Get
        End Property
    End Class

    Public Class TreeLayout
        Public Root As TreeLayoutNode
        ''' <summary>
        ''' Gap between adjacent siblings, while BorderTreeSize is the minimum gap between the
        ''' facing contours of neighbouring subtrees and BorderLevelSize is the extra gap between
        ''' levels.
        ''' </summary>
        Public BorderNodeSize As Integer
        Public BorderTreeSize As Integer
        Public BorderLevelSize As Integer
        Public LayoutFlowDirection As LayoutFlowDirection

        ''' <summary>
        ''' Largest control width and height per depth, rebuilt by every Layout.
        ''' </summary>
        Private Levels As New List(Of Level)
        ''' <summary>
        ''' LevelSum(i) is the combined extent of levels 0 to i-1, so LevelSum(0) is 0.
        ''' </summary>
        Private LevelSum() As Integer
        ''' <summary>
        ''' Smallest sibling-axis coordinate from SecondWalk; it starts at 0, so ThirdWalk only
        ''' moves nodes when some coordinate is negative.
        ''' </summary>
        Private MinCoord As Single

        Private Class Level
            Public Height As Integer
            Public Width As Integer
        End Class

        ''' <summary>
        ''' Width is added to every X and Height to every Y in ThirdWalk.
        ''' </summary>
        Public Location As Drawing.Size

        ''' <summary>
        ''' The whole subtree goes with the node, but the node's own Parent field is left as it was.
        ''' Layout dereferences Root, so a tree whose root was deleted cannot be laid out.
        ''' </summary>
        Public Sub Delete(ByVal node As TreeLayoutNode)
            If Me.Root Is node Then
                Me.Root = Nothing
            Else
                delete_r(Me.Root, node)
            End If
        End Sub

        ''' <summary>
        ''' Returning straight after Remove means the For Each never continues over the list it just
        ''' changed, which would throw.
        ''' </summary>
        Private Function delete_r(ByVal parent As TreeLayoutNode, ByVal node As TreeLayoutNode) As Boolean
            For Each t As TreeLayoutNode In parent.Nodes
                If t Is node Then
                    parent.Nodes.Remove(node)
                    Return True
                End If
                If delete_r(t, node) Then Return True
            Next
            Return False
        End Function

        Private Sub UpdateLevel(ByVal node As TreeLayoutNode, ByVal levelIndex As Integer)
            Dim l As Level
            ' FirstWalk reaches a depth only after visiting its parent, so levelIndex is never
            ' more than Count and Add puts the new level at index levelIndex.
            If Me.Levels.Count <= levelIndex Then
                l = New Level
                Me.Levels.Add(l)
            Else
                l = Me.Levels(levelIndex)
            End If
            ' Both width and height are kept so CalculateLevelLocation can choose either one
            ' depending on the flow direction.
            l.Width = Math.Max(node.Control.Width, l.Width)
            l.Height = Math.Max(node.Control.Height, l.Height)
        End Sub

        Private Sub CalculateLevelLocation()
            ' ls gets Count+1 entries because the bound is an upper index. Example: level heights
            ' 30 and 50 flowing down give ls = {0, 30, 80}.
            Dim c As Integer, ls(Me.Levels.Count) As Integer
            For i As Integer = 0 To Me.Levels.Count - 1
                If Me.LayoutFlowDirection = LayoutFlowDirection.Down Then
                    c += Me.Levels(i).Height
                Else
                    c += Me.Levels(i).Width
                End If
                ls(i + 1) = c
            Next
            Me.LevelSum = ls
        End Sub

        ''' <summary>
        ''' The order is required: CalculateLevelLocation needs the Levels filled by FirstWalk,
        ''' SecondWalk reads LevelSum, and ThirdWalk needs the MinCoord found by SecondWalk.
        ''' </summary>
        Public Sub Layout()
            Me.Levels.Clear()
            FirstWalk()
            CalculateLevelLocation()
            SecondWalk(0)
            ThirdWalk(Me.Root)
        End Sub

        Private Sub FirstWalk()
            FirstWalk(Root, 0)
        End Sub

        ''' <summary>
        ''' Post-order pass: children are placed and separated before their parent is centred over
        ''' them.
        ''' </summary>
        Private Sub FirstWalk(ByVal node As TreeLayoutNode, ByVal levelIndex As Integer)
            node.Prelim = 0
            node.Modifier = 0
            node.Ancestor = node
            node.Thread = Nothing
            node.Change = 0
            node.Shift = 0
            UpdateLevel(node, levelIndex)
            If node.ChildCount = 0 Then
                Dim leftSibling As TreeLayoutNode = node.LeftSibling
                If leftSibling IsNot Nothing Then
                    ' A leaf starts right after its left sibling, or at 0 when it is the first
                    ' child. Example: left sibling Prelim 0, size 80, BorderNodeSize 10 gives
                    ' Prelim 90.
                    node.Prelim = leftSibling.Prelim + NodeSize(leftSibling) + Me.BorderNodeSize
                End If
            Else
                ' defaultAncestor is passed through ApportionLayout for each child in
                ' left-to-right order, so each call sees the result of the one before.
                Dim defaultAncestor As TreeLayoutNode = node.Nodes(0)
                For Each t As TreeLayoutNode In node.Nodes
                    FirstWalk(t, levelIndex + 1)
                    defaultAncestor = ApportionLayout(t, defaultAncestor)
                Next
                ' Must run after all children are apportioned, because MoveSubtree only records
                ' the movement that intermediate siblings still need.
                ExecuteShifts(node)

                ' Centre of the span from the leftmost child's start to the rightmost child's end.
                ' Example: children at 0 and 90 with the last one 80 wide give 85.
                Dim midPoint As Single = (node.LeftMostChild.Prelim + node.RightMostChild.Prelim + NodeSize(node.RightMostChild)) / 2
                Dim leftSibling As TreeLayoutNode = node.LeftSibling
                If leftSibling IsNot Nothing Then
                    node.Prelim = leftSibling.Prelim + NodeSize(leftSibling) + Me.BorderNodeSize
                    ' The parent keeps its place after its sibling and Modifier moves its children
                    ' under it instead. Example: Prelim 200, midpoint 85, width 60 gives Modifier
                    ' 145, so the children's centre 85+145=230 equals the parent's centre 200+30.
                    node.Modifier = node.Prelim - midPoint + NodeSize(node) \ 2
                Else
                    ' With no left sibling the parent moves to the centre of its children.
                    ' Example: midpoint 85, width 60 gives Prelim 55.
                    node.Prelim = midPoint - NodeSize(node) \ 2
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks the right contour of the subtrees to the left of v and the left contour of v's
        ''' subtree one level at a time, pushing v right wherever they come closer than
        ''' BorderTreeSize. The s variables sum Modifier along each contour because Prelim is
        ''' relative to ancestors.
        ''' </summary>
        Private Function ApportionLayout(ByVal v As TreeLayoutNode, ByVal defaultAncestor As TreeLayoutNode) As TreeLayoutNode
            Dim w As TreeLayoutNode = v.LeftSibling
            If w IsNot Nothing Then
                Dim vInnerRight As TreeLayoutNode = v, vOuterRight As TreeLayoutNode = v
                Dim vInnerLeft As TreeLayoutNode = w, vOuterLeft As TreeLayoutNode = vInnerRight.LeftMostSibling
                Dim sir As Single = vInnerRight.Modifier, sor As Single = vOuterRight.Modifier
                Dim sil As Single = vInnerLeft.Modifier, sol As Single = vOuterLeft.Modifier
                ' Stops as soon as either inner contour runs out, so only depths both sides reach
                ' are compared.
                While vInnerLeft.NextRight IsNot Nothing AndAlso vInnerRight.NextLeft IsNot Nothing
                    vInnerLeft = vInnerLeft.NextRight
                    vInnerRight = vInnerRight.NextLeft
                    If vOuterLeft IsNot Nothing Then vOuterLeft = vOuterLeft.NextLeft
                    If vOuterRight IsNot Nothing Then vOuterRight = vOuterRight.NextRight
                    If vOuterRight IsNot Nothing Then vOuterRight.Ancestor = v
                    ' Overlap at this depth. Example: left node at 100 with size 80 ends at 180,
                    ' plus gap 10 gives 190; right node at 150 means a shift of 40.
                    Dim shift As Single = vInnerLeft.Prelim + sil + NodeSize(vInnerLeft) - (vInnerRight.Prelim + sir) + Me.BorderTreeSize
                    If shift > 0 Then
                        ' The shift is converted with CInt before moving; the running sums for v's
                        ' side grow by the same amount so later depths see the moved positions.
                        MoveSubtree(Ancestor(vInnerLeft, v, defaultAncestor), v, CInt(shift))
                        sir += shift
                        sor += shift
                    End If
                    sil += vInnerLeft.Modifier
                    sir += vInnerRight.Modifier
                    If vOuterLeft IsNot Nothing Then sol += vOuterLeft.Modifier
                    If vOuterRight IsNot Nothing Then sor += vOuterRight.Modifier
                End While
                ' The left side is deeper, so the right outer contour is threaded into it, and the
                ' Modifier correction makes modifier sums taken through the thread match the real
                ' positions.
                If vInnerLeft.NextRight IsNot Nothing AndAlso vOuterRight.NextRight Is Nothing Then
                    vOuterRight.Thread = vInnerLeft.NextRight
                    vOuterRight.Modifier += sil - sor
                End If
                ' The right side is deeper: the left outer contour is threaded into v's subtree
                ' and v becomes the default ancestor for the siblings that follow.
                If vInnerRight.NextLeft IsNot Nothing AndAlso vOuterLeft.NextLeft Is Nothing Then
                    vOuterLeft.Thread = vInnerRight.NextLeft
                    vOuterLeft.Modifier += sir - sol
                    defaultAncestor = v
                End If
            End If
            Return defaultAncestor
        End Function

        Private Function Ancestor(ByVal vInnerLeft As TreeLayoutNode, ByVal v As TreeLayoutNode, ByVal defaultAncestor As TreeLayoutNode) As TreeLayoutNode
            ' The contour node's recorded ancestor is used only if it is a sibling of v; otherwise
            ' the default ancestor from ApportionLayout is used.
            If vInnerLeft.Ancestor.Parent Is v.Parent Then Return vInnerLeft.Ancestor
            Return defaultAncestor
        End Function

        ''' <summary>
        ''' Size along the sibling axis: width when flowing down, height when flowing right.
        ''' </summary>
        Private Function NodeSize(ByVal v As TreeLayoutNode) As Integer
            If Me.LayoutFlowDirection = LayoutFlowDirection.Down Then
                Return v.Control.Width
            Else
                Return v.Control.Height
            End If
        End Function

        ''' <summary>
        ''' wPlus moves at once through Prelim and Modifier, and the shift is split by the number of
        ''' sibling positions between the two subtrees. Example: indexes 0 and 2 with shift 40 give
        ''' Change -20 on wPlus, +20 on wMinus, and Shift +40 on wPlus.
        ''' </summary>
        Private Sub MoveSubtree(ByVal wMinus As TreeLayoutNode, ByVal wPlus As TreeLayoutNode, ByVal shift As Integer)
            Dim subTrees As Integer = wPlus.Siblings.IndexOf(wPlus) - wMinus.Siblings.IndexOf(wMinus)
            wPlus.Change -= shift / subTrees
            wPlus.Shift += shift
            wMinus.Change += shift / subTrees
            wPlus.Prelim += shift
            wPlus.Modifier += shift
        End Sub

        ''' <summary>
        ''' Goes through the children from right to left, moving each one by the running shift.
        ''' Continuing the MoveSubtree example: child 2 moves 0 and shift becomes 20, child 1 moves
        ''' 20 and shift becomes 0, child 0 moves 0, so the middle sibling gets half of the 40.
        ''' </summary>
        Public Sub ExecuteShifts(ByVal v As TreeLayoutNode)
            Dim shift As Integer
            Dim change As Integer
            For i As Integer = v.Nodes.Count - 1 To 0 Step -1
                Dim w As TreeLayoutNode = v.Nodes(i)
                w.Prelim += shift
                w.Modifier += shift
                change += CInt(w.Change)
                shift = CInt(shift + w.Shift + change)
            Next
        End Sub
        Private Sub SecondWalk(ByVal modifier As Integer)
            ' Reset before each walk so a value from an earlier layout cannot carry over.
            Me.MinCoord = 0
            SecondWalk(Me.Root, modifier, 0)
        End Sub

        ''' <summary>
        ''' Pre-order pass: the sibling axis is Prelim plus the ancestors' summed Modifier. The
        ''' level axis is LevelSum plus BorderLevelSize per level. Example: level 2 with heights 30
        ''' and 50 and gap 20 gives Y = 80 + 40 = 120.
        ''' </summary>
        Private Sub SecondWalk(ByVal v As TreeLayoutNode, ByVal modifier As Integer, ByVal levelIndex As Integer)
            If Me.LayoutFlowDirection = LayoutFlowDirection.Down Then
                v.X = CInt(v.Prelim + modifier)
                v.Y = Me.LevelSum(levelIndex) + Me.BorderLevelSize * levelIndex
                Me.MinCoord = Math.Min(CSng(v.X), Me.MinCoord)
            Else
                v.Y = CInt(v.Prelim + modifier)
                v.X = Me.LevelSum(levelIndex) + Me.BorderLevelSize * levelIndex
                Me.MinCoord = Math.Min(CSng(v.Y), Me.MinCoord)
            End If

            ' Children of a collapsed node keep whatever X and Y they already had.
            If v.IsCollapsed Then Exit Sub
            For Each t As TreeLayoutNode In v.Nodes
                SecondWalk(t, CInt(modifier + v.Modifier), levelIndex + 1)
            Next
        End Sub

        ''' <summary>
        ''' MinCoord is 0 or negative, so subtracting it makes the smallest sibling-axis coordinate
        ''' 0 before Location is added.
        ''' </summary>
        Private Sub ThirdWalk(ByVal v As TreeLayoutNode)
            If Me.LayoutFlowDirection = LayoutFlowDirection.Down Then
                v.X = CInt(v.X - Me.MinCoord)
            Else
                v.Y = CInt(v.Y - Me.MinCoord)
            End If
            v.X += Me.Location.Width
            v.Y += Me.Location.Height
            For Each t As TreeLayoutNode In v.Nodes
                ThirdWalk(t)
            Next
        End Sub
    End Class

    Private _tree As TreeLayout
    ''' <summary>
    ''' Set while Refresh rebuilds; it makes drawSplines and NodeControlResize return early so
    ''' moving controls does not draw or schedule another refresh.
    ''' </summary>
    Private SuspendEvents As Boolean
    ''' <summary>
    ''' Makes sure at most one Idle handler is registered at a time.
    ''' </summary>
    Private RefreshOnIdle As Boolean

    Public Sub New(ByVal layoutTree As TreeLayout)
        InitializeComponent()
        ' Makes erasing and painting both happen in the paint message, which suits the curves
        ' drawn in the Paint handler.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.UpdateStyles()
        Me._tree = layoutTree
    End Sub

    Private Sub TreeLayoutUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Tree is read here, so it must already be set through the constructor.
        checkFlowToolStripMenuItems()
        Me.Refresh()
    End Sub

    Public Property Tree() As TreeLayout
        Get
            Return Me._tree
        End Get
        Set(ByVal value As TreeLayout)
            _tree = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Returning the current position means focusing a node control never scrolls the view.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        Return Me.AutoScrollPosition
    End Function

    ''' <summary>
    ''' Every hosted control that is not a visible node control is removed, including those under
    ''' collapsed nodes. Removal is done from a separate list because removing inside a For Each
    ''' over Controls would change the collection being enumerated.
    ''' </summary>
    Private Sub showControls(ByVal wt As TreeLayout)
        Dim keptControls As New List(Of Control)   'All the controls we will keep here after re-layout of the tree
        showControls(wt.Root, keptControls)

        'First remove controls from the control collection that are no longer needed. Otherwise they stay there ever
        Dim removedNodeControls As New List(Of Control)
        For Each c As Control In Me.Controls
            If Not keptControls.Contains(c) Then removedNodeControls.Add(c)
        Next
        For Each c As Control In removedNodeControls
            Me.Controls.Remove(c)
        Next

        Dim newNodeControls As New List(Of Control)
        For Each c As Control In keptControls
            If Not Me.Controls.Contains(c) Then newNodeControls.Add(c)
        Next
        Me.Controls.AddRange(newNodeControls.ToArray)
    End Sub

    Private Sub showControls(ByVal wn As TreeLayoutNode, ByVal nodeControls As List(Of Control))
        ' AutoScrollPosition is zero or negative when scrolled, so the controls move with the
        ' scrolled content.
        Dim l As New System.Drawing.Point(wn.X + Me.AutoScrollPosition.X, wn.Y + Me.AutoScrollPosition.Y)
        wn.Control.Location = l
        nodeControls.Add(wn.Control)
        ' Removing before adding leaves exactly one subscription per control however many times
        ' Refresh runs.
        RemoveHandler wn.Control.Resize, AddressOf NodeControlResize
        AddHandler wn.Control.Resize, AddressOf NodeControlResize

        If wn.IsCollapsed Then Exit Sub
        For Each t As TreeLayoutNode In wn.Nodes
            showControls(t, nodeControls)
        Next
    End Sub

    Private Sub Clear()
        ClearBackground(Me)
    End Sub

    ''' <summary>
    ''' Paints over the whole client area with BackColor straight away, outside the normal paint
    ''' cycle.
    ''' </summary>
    Private Sub ClearBackground(ByVal c As Control)
        Using brush As New SolidBrush(c.BackColor)
            Using g As Drawing.Graphics = c.CreateGraphics
                g.FillRectangle(brush, 0, 0, c.Width, c.Height)
            End Using
        End Using
    End Sub

    Public Overrides Sub Refresh()
        ' Exceptions are ignored, such as from a tree without a root, and Finally still resumes
        ' events and repaints.
        Try
            SuspendRefresh()
            Clear()
            Tree.Layout()
            showControls(Tree)
        Catch ex As Exception

        Finally
            ResumeRefresh()
            MyBase.Refresh()
        End Try
    End Sub

    Private Sub SuspendRefresh()
        Me.SuspendLayout()
        Me.SuspendEvents = True
    End Sub

    Private Sub ResumeRefresh()
        ' The flag is cleared before drawing because drawSplines returns early while it is set.
        Me.SuspendEvents = False
        Me.ResumeLayout()
        Using g As Drawing.Graphics = Me.CreateGraphics
            Me.drawSplines(Me, g)
        End Using
    End Sub

    ''' <summary>
    ''' Exceptions while drawing are ignored so painting goes on.
    ''' </summary>
    Private Sub PaintSplines(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Try
            Me.drawSplines(Me, e.Graphics)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub drawSplines(ByVal c As Control, ByVal g As System.Drawing.Graphics)
        If Me.SuspendEvents Then Return
        If Me.Tree Is Nothing Then Exit Sub
        Dim sCont As ScrollableControl = TryCast(c, ScrollableControl)
        If sCont IsNot Nothing Then
            ' Moves the drawing origin by the scroll offset so curves drawn in layout coordinates
            ' line up with the controls placed by showControls.
            Dim m As New Drawing2D.Matrix(1, 0, 0, 1, sCont.AutoScrollPosition.X, sCont.AutoScrollPosition.Y)
            g.Transform = m
        End If
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        drawSplines(g, Me.Tree, Me.Tree.Root)
    End Sub

    ''' <summary>
    ''' Where a curve enters a child: top centre when flowing down, left middle when flowing right.
    ''' </summary>
    Private Function ChildAnchor(ByVal n As TreeLayoutNode, ByVal direction As LayoutFlowDirection) As Point
        If direction = replay.LayoutFlowDirection.Down Then
            Return New Point(n.X + n.Control.Width \ 2, n.Y)
        Else
            Return New Point(n.X, n.Y + n.Control.Height \ 2)
        End If
    End Function

    ''' <summary>
    ''' Where curves leave a parent: bottom centre when flowing down, right middle when flowing
    ''' right.
    ''' </summary>
    Private Function ParentAnchor(ByVal n As TreeLayoutNode, ByVal direction As LayoutFlowDirection) As Point
        If direction = replay.LayoutFlowDirection.Down Then
            Return New Point(n.X + n.Control.Width \ 2, n.Y + n.Control.Height)
        Else
            Return New Point(n.X + n.Control.Width, n.Y + n.Control.Height \ 2)
        End If
    End Function

    ''' <summary>
    ''' Draws a curve from the node to each of its children, then from each child down its own
    ''' subtree. The curve leaves the parent and reaches the child along the flow direction, bending
    ''' halfway across the gap between the levels.
    ''' </summary>
    Private Sub drawSplines(ByVal g As System.Drawing.Graphics, ByVal t As TreeLayout, ByVal n As TreeLayoutNode)
        ' A collapsed node draws no curves and its subtree is not visited.
        If n Is Nothing OrElse n.Control Is Nothing OrElse n.IsCollapsed Then Exit Sub
        Using p As New System.Drawing.Pen(Drawing.Color.Black, 2)
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round
            Dim start As Point = ParentAnchor(n, t.LayoutFlowDirection)
            For Each nn As TreeLayoutNode In n.Nodes
                If nn.Control Is Nothing Then Continue For
                Dim finish As Point = ChildAnchor(nn, t.LayoutFlowDirection)
                Dim c1, c2 As Point
                If t.LayoutFlowDirection = replay.LayoutFlowDirection.Down Then
                    ' Example: start (100,50) and finish (40,120) give midY 85, so the control
                    ' points are (100,85) and (40,85).
                    Dim midY As Integer = (start.Y + finish.Y) \ 2
                    c1 = New Point(start.X, midY)
                    c2 = New Point(finish.X, midY)
                Else
                    Dim midX As Integer = (start.X + finish.X) \ 2
                    c1 = New Point(midX, start.Y)
                    c2 = New Point(midX, finish.Y)
                End If
                g.DrawBezier(p, start, c1, c2, finish)
            Next
        End Using
        For Each nn As TreeLayoutNode In n.Nodes
            drawSplines(g, t, nn)
        Next
    End Sub

    Private Sub drawSplines_safekeep(ByVal g As System.Drawing.Graphics, ByVal t As TreeLayout, ByVal n As TreeLayoutNode)
        Dim p As New System.Drawing.Pen(Drawing.Color.Black, 2)
        Dim direction As Boolean = t.LayoutFlowDirection = replay.LayoutFlowDirection.Down

        p.EndCap = System.Drawing.Drawing2D.LineCap.Round
        Dim oo As Integer = t.BorderLevelSize \ 2  'offset
        Dim s As Integer = t.BorderLevelSize
        Dim tension As Single = 0

        Dim parentPoint As Point
        If direction = True Then
            parentPoint = New Point(n.X + n.Control.Width \ 2, n.Y + n.Control.Height)
        Else
            parentPoint = New Point(n.X + n.Control.Width, n.Y + n.Control.Height \ 2)
        End If
        Dim beginPoint As System.Drawing.Point = parentPoint
        For Each nn As TreeLayoutNode In n.Nodes
            If direction Then
                Dim childAnchor1 As New Point(nn.X + nn.Control.Width \ 2, nn.Y)
                Dim cornerPoint As New Point(beginPoint.X, nn.Y - t.BorderLevelSize)
                g.DrawLine(p, beginPoint, cornerPoint)
                g.DrawCurve(p, New Point() {cornerPoint, New Point(cornerPoint.X, cornerPoint.Y + oo), New Point(childAnchor1.X, childAnchor1.Y - oo), childAnchor1}, tension)
                drawSplines(g, t, nn)
            Else
                Dim childAnchor1 As New Point(nn.X, nn.Y + nn.Control.Height \ 2)
                Dim cornerPoint As New Point(nn.X - t.BorderLevelSize, beginPoint.Y)
                g.DrawLine(p, beginPoint, cornerPoint)
                g.DrawCurve(p, New Point() {cornerPoint, New Point(cornerPoint.X + oo, cornerPoint.Y), New Point(childAnchor1.X - oo, childAnchor1.Y), childAnchor1}, tension)
                drawSplines(g, t, nn)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Relayout is pushed back to the idle event so a burst of resizes ends in one Refresh.
    ''' </summary>
    Private Sub NodeControlResize(ByVal sender As Object, ByVal e As EventArgs)
        If Me.SuspendEvents Then Exit Sub
        If Not Me.RefreshOnIdle Then
            Me.RefreshOnIdle = True
            AddHandler Application.Idle, AddressOf ApplicationIdleRefresh
        End If
    End Sub

    Private Sub ApplicationIdleRefresh(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The handler removes itself first, so it runs once per scheduled refresh.
            RemoveHandler Application.Idle, AddressOf ApplicationIdleRefresh
            Me.RefreshOnIdle = False
            Me.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HorizontalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorizontalToolStripMenuItem.Click
        RaiseTreeLayoutFlowDirectionChanged(replay.LayoutFlowDirection.Right)
    End Sub

    Private Sub VerticalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalToolStripMenuItem.Click
        RaiseTreeLayoutFlowDirectionChanged(replay.LayoutFlowDirection.Down)
    End Sub

    ''' <summary>
    ''' Only the direction and the menu checks change here, and listeners get the tree. Exceptions,
    ''' for example from a missing Tree, are ignored.
    ''' </summary>
    Private Sub RaiseTreeLayoutFlowDirectionChanged(ByVal what As LayoutFlowDirection)
        Try
            Me.Tree.LayoutFlowDirection = what
            checkFlowToolStripMenuItems()
            RaiseEvent TreeLayoutFlowDirectionChanged(Me, Me.Tree)
        Catch ex As Exception

        End Try
    End Sub

    Public Event TreeLayoutFlowDirectionChanged(ByVal sender As Object, ByVal tree As TreeLayout)

    Private Sub checkFlowToolStripMenuItems()
        ' The checked state of each menu item follows the tree's current direction.
        Me.HorizontalToolStripMenuItem.Checked = Me.Tree.LayoutFlowDirection = replay.LayoutFlowDirection.Right
        Me.VerticalToolStripMenuItem.Checked = Me.Tree.LayoutFlowDirection = replay.LayoutFlowDirection.Down
    End Sub
End Class
