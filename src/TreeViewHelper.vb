' Tree view routines that walk up from a node to find an ancestor by the type of its Tag, search
' subtrees depth-first by Tag identity or full path, change check boxes in bulk and hit-test
' nodes. AddCheckHandlers adds menu items whose Tag holds the tree view; their click handlers read
' the tree and its selected node back through that Tag and call the recursive check routines. The
' handlers swallow every exception, so a click that fails changes nothing further.
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Public Class TreeViewHelper
    Public Shared Function FindAncestorWithTagType(ByVal tn As TreeNode, _
                                                   ByVal tagType As Type) As TreeNode

        Do
            ' A node matches when its Tag is of tagType or derives from it; a null Tag or a null
            ' starting node throws here. The starting node is checked first, then each parent up
            ' to the root.
            If tn.Tag.GetType Is tagType OrElse tn.Tag.GetType.IsSubclassOf(tagType) Then
                Return tn
            Else
                tn = tn.Parent
            End If
        Loop Until tn Is Nothing

        ' Reached once the walk has passed the root without a match.
        Return Nothing

    End Function

    ''' <summary>
    ''' Pre-order depth-first search by reference (Is), so an equal but distinct tag object never
    ''' matches, and the first hit wins.
    ''' </summary>
    Public Shared Function FindNodeWithTag(ByVal tnc As TreeNodeCollection, _
                                           ByVal Tag As Object) As TreeNode

        For Each tn As TreeNode In tnc
            If tn.Tag Is Tag Then
                Return tn
            End If
            Dim x As TreeNode = FindNodeWithTag(tn.Nodes, Tag)
            If x IsNot Nothing Then
                Return x
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function FindAncestorWithTagType(ByVal tv As TreeView, _
                                                   ByVal tagType As Type) As TreeNode
        ' Starts from the selected node, so an empty selection throws inside the overload.
        Return FindAncestorWithTagType(tv.SelectedNode, tagType)
    End Function


    ''' <summary>
    ''' FullPath joins the node texts from the root with the tree's PathSeparator, for example
    ''' Root\Child. The search may visit every node, so its cost grows with the whole tree.
    ''' </summary>
    Public Shared Function FindNodeForFullpath(ByVal path As String, ByVal tnc As TreeNodeCollection) As TreeNode

        For Each tn As TreeNode In tnc
            If tn.FullPath = path Then
                Return tn
            End If
            Dim x As TreeNode = FindNodeForFullpath(path, tn.Nodes)
            If x IsNot Nothing Then
                Return x
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True when parent is child itself or any of its ancestors; the walk stops after the root,
    ''' whose Parent is Nothing.
    ''' </summary>
    Public Shared Function HasRelationship(ByVal parent As TreeNode, ByVal child As TreeNode) As Boolean
        Do Until child Is Nothing
            If parent Is child Then
                Return True
            End If
            child = child.Parent
        Loop
        Return False
    End Function

    Public Shared Function CreateTreeNode(ByVal text As String, _
                                          ByVal tag As Object, _
                                          ByVal imageIndex As Integer) As TreeNode
        ' One index serves as both the normal image and the selected image.
        Dim tvn As New TreeNode(text, _
                                imageIndex, _
                                imageIndex)
        tvn.Tag = tag
        Return tvn
    End Function

    ''' <summary>
    ''' Root nodes have no Parent, so their siblings are the tree's top-level collection; a node not
    ''' yet in a tree has no TreeView and throws.
    ''' </summary>
    Public Shared Function Siblings(ByVal tn As TreeNode) As TreeNodeCollection
        If tn.Parent IsNot Nothing Then
            Return tn.Parent.Nodes
        Else
            Return tn.TreeView.Nodes
        End If
    End Function

    Public Shared Sub SelectNodeUnderMouseIfRightClick(ByVal tv As TreeView, ByVal e As MouseEventArgs)
        ' Selecting the node under a right-click makes routines that read SelectedNode, such as
        ' the handlers from AddCheckHandlers, act on the node that was clicked.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tn As TreeNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If tn IsNot Nothing Then
                tv.SelectedNode = tn
            End If
        End If
    End Sub

    Public Shared Function GetNodeAtPoint(ByVal tv As TreeView, ByVal e As DragEventArgs) As TreeNode
        ' Drag events carry screen coordinates, so they are turned into client coordinates before
        ' the hit test.
        Dim pt As Point = tv.PointToClient(New Point(e.X, e.Y))
        Return tv.GetNodeAt(pt)
    End Function

    ''' <summary>
    ''' Picks a neighbour to select once tn is gone: the next sibling, else the previous one, else
    ''' the parent. A lone root gives Nothing.
    ''' </summary>
    Public Shared Function FindNextNodeIfDeleted(ByVal tn As TreeNode) As TreeNode
        If tn.NextNode IsNot Nothing Then Return tn.NextNode
        If tn.PrevNode IsNot Nothing Then Return tn.PrevNode
        Return tn.Parent
    End Function

    ''' <summary>
    ''' A childless node is itself the leaf and takes the value; otherwise only the leaves below
    ''' change, and the node's own box is left as it was.
    ''' </summary>
    Public Shared Sub CheckLeafNodes(ByVal tn As TreeNode, ByVal value As Boolean)
        If tn.Nodes.Count = 0 Then
            tn.Checked = value
        Else
            CheckLeafNodes(tn.Nodes, value)
        End If
    End Sub


    Public Shared Sub CheckLeafNodes(ByVal tnc As TreeNodeCollection, ByVal value As Boolean)
        Dim subNode As TreeNode
        For Each subNode In tnc
            If subNode.Nodes.Count = 0 Then
                'it's a leaf node. Selects if "true"
                subNode.Checked = value
            Else
                'the node has subnodes. The CheckLeafNodes procedure is called recursively
                CheckLeafNodes(subNode.Nodes, value)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sets the node and every descendant, unlike CheckLeafNodes, which leaves inner nodes alone.
    ''' </summary>
    Public Shared Sub CheckAllNodes(ByVal tn As TreeNode, ByVal value As Boolean)
        tn.Checked = value
        CheckAllNodes(tn.Nodes, value)
    End Sub


    Public Shared Sub CheckAllNodes(ByVal tnc As TreeNodeCollection, ByVal value As Boolean)
        Dim subNode As TreeNode
        For Each subNode In tnc
            subNode.Checked = value
            CheckAllNodes(subNode.Nodes, value)
        Next
    End Sub

    ''' <summary>
    ''' Flips each node on its own rather than setting one value, so a mixed subtree stays mixed: a
    ''' checked parent with an unchecked child ends unchecked with a checked child.
    ''' </summary>
    Public Shared Sub InvertSubTreeNodes(ByVal tn As TreeNode)
        tn.Checked = Not tn.Checked
        InvertSubTreeNodes(tn.Nodes)
    End Sub

    Public Shared Sub InvertSubTreeNodes(ByVal tnc As TreeNodeCollection)
        Dim subNode As TreeNode
        For Each subNode In tnc
            subNode.Checked = Not subNode.Checked
            InvertSubTreeNodes(subNode.Nodes)
        Next
    End Sub

    ''' <summary>
    ''' Every item's Tag holds tv, so the shared handlers find the tree through the sender and can
    ''' serve any number of trees. The leaf items act on the selected node's children, or on the
    ''' whole tree when nothing is selected; the subtree items act on the selected node and all
    ''' nodes below it.
    ''' </summary>
    Public Shared Sub AddCheckHandlers(ByVal menu As ToolStripMenuItem, _
                                       ByVal tv As TreeView)
        Dim tsmi As ToolStripMenuItem

        tsmi = New ToolStripMenuItem("Check leaf nodes", _
                                     Nothing, _
                                     AddressOf CheckLeafNodesHandler)
        tsmi.Tag = tv
        menu.DropDownItems.Add(tsmi)

        tsmi = New ToolStripMenuItem("Uncheck leaf nodes", _
                                     Nothing, _
                                     AddressOf UnCheckLeafNodesHandler)
        tsmi.Tag = tv
        menu.DropDownItems.Add(tsmi)

        tsmi = New ToolStripMenuItem("Check subtree", _
                                     Nothing, _
                                     AddressOf CheckAllNodesHandler)
        tsmi.Tag = tv
        menu.DropDownItems.Add(tsmi)

        tsmi = New ToolStripMenuItem("Uncheck subtree", _
                                     Nothing, _
                                     AddressOf UnCheckAllNodesHandler)
        tsmi.Tag = tv
        menu.DropDownItems.Add(tsmi)

        tsmi = New ToolStripMenuItem("Invert subtree", _
                                     Nothing, _
                                     AddressOf InvertSubTreeNodesHandler)
        tsmi.Tag = tv
        menu.DropDownItems.Add(tsmi)


    End Sub

    Private Shared Sub CheckLeafNodesHandler(ByVal sender As Object, _
                                             ByVal e As System.EventArgs)
        ' An exception is swallowed, so a sender or Tag of the wrong kind makes the click do
        ' nothing.
        Try

            ' With a selection this is the selected node's children; with none it is the tree's
            ' root collection, so every leaf changes.
            Dim tnc As TreeNodeCollection = GetToolStripMenuItemTreeViewTagNodeCollection(sender)
            CheckLeafNodes(tnc, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Sub UnCheckLeafNodesHandler(ByVal sender As Object, _
                                               ByVal e As System.EventArgs)
        Try
            Dim tnc As TreeNodeCollection = GetToolStripMenuItemTreeViewTagNodeCollection(sender)
            CheckLeafNodes(tnc, False)
        Catch ex As Exception
        End Try

    End Sub


    Private Shared Sub CheckAllNodesHandler(ByVal sender As Object, _
                                            ByVal e As System.EventArgs)
        Try
            ' With no selection tn is Nothing and CheckAllNodes throws, which the Catch hides, so
            ' the click changes nothing.
            Dim tn As TreeNode = GetToolStripMenuItemTreeViewTagSelectedNode(sender)
            CheckAllNodes(tn, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Sub UnCheckAllNodesHandler(ByVal sender As Object, _
                                              ByVal e As System.EventArgs)
        Try
            Dim tn As TreeNode = GetToolStripMenuItemTreeViewTagSelectedNode(sender)
            CheckAllNodes(tn, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub InvertSubTreeNodesHandler(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs)
        Try
            Dim tn As TreeNode = GetToolStripMenuItemTreeViewTagSelectedNode(sender)
            InvertSubTreeNodes(tn)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes the same choice as the menu-handler helper below, but takes the tree directly.
    ''' </summary>
    <Obsolete()> _
    Public Shared Function GetNodeCollection(ByVal tv As TreeView) As TreeNodeCollection
        Dim tn As TreeNode = tv.SelectedNode
        If tn Is Nothing Then
            Return tv.Nodes
        Else
            Return tn.Nodes
        End If
    End Function

    Private Shared Function GetToolStripMenuItemTreeViewTagSelectedNode(ByVal sender As Object) As TreeNode
        ' Either cast throws if sender is not a ToolStripMenuItem or its Tag is not a TreeView;
        ' the handlers catch that.
        Dim tv As TreeView = CType(CType(sender, ToolStripMenuItem).Tag, TreeView)
        Return tv.SelectedNode
    End Function

    Private Shared Function GetToolStripMenuItemTreeViewTagNodeCollection(ByVal sender As Object) As TreeNodeCollection
        Dim tv As TreeView = CType(CType(sender, ToolStripMenuItem).Tag, TreeView)
        ' Picks the selected node's children, or the root collection when nothing is selected.
        Dim tn As TreeNode = tv.SelectedNode
        If tn Is Nothing Then
            Return tv.Nodes
        Else
            Return tn.Nodes
        End If
    End Function

    Private Class CollectionAndTag
        Public Collection As ArrayList
        Public Tag As Object
    End Class

End Class
