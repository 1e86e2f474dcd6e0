' Hosts an editable rule tree as a graphical layout, with one statistics summary control per rule
' and one for the tree itself, each wrapped in a resize border and placed in a tree layout node.
' Rebuilding walks the rule tree depth-first and records each control and layout node in
' dictionaries keyed by identifier. Requests raised by the summary controls open detail windows
' (rows, conditions, sub rules, aggregates, add rule); each window is tracked in a per-kind
' dictionary so one window exists per rule and kind, and is dropped when it closes. Change
' notifications from those windows are forwarded outward through the two interface events, update
' the data view controller, and then refresh the affected controls and windows or rebuild the
' layout.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System
Public Class RuleTreeSplineEditorUserControl
    Inherits System.Windows.Forms.UserControl
    Implements IRuleTreeRuleEditor
    Implements IRuleTreeRuleCollectionEditor

    ''' <summary>
    ''' Setting the controller also takes its rule tree straight into the backing field, without
    ''' going through the RuleTree setter, and then rebuilds the layout through Refresh. Setting
    ''' Nothing clears the tree, so the rebuild only empties the control and node dictionaries.
    ''' </summary>
    Public Shadows Property DataViewCache() As RuleTreeDataViewController
        Get
            Return _dataViewCache
        End Get
        Set(ByVal value As RuleTreeDataViewController)
            _dataViewCache = value
            _ruleTree = If(value Is Nothing, Nothing, value.RuleTree)
            Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Needs DataViewCache to be set; with no controller the getter throws a
    ''' NullReferenceException.
    ''' </summary>
    Public ReadOnly Property SourceTable() As DataTable
        Get
            Return DataViewCache.DataTable
        End Get
    End Property

    ''' <summary>
    ''' Unlike the controller setter, this setter rebuilds the layout at once through
    ''' populateRuleTree rather than through Refresh.
    ''' </summary>
    Public Property RuleTree() As RuleTree
        Get
            Return _ruleTree
        End Get
        Set(ByVal value As RuleTree)
            _ruleTree = value
            populateRuleTree()
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Only stores the tree and controller; the layout is built later, on the first Load.
    ''' </summary>
    Public Sub New(ByVal rt As Replay.RuleTree, ByVal dvt As Replay.RuleTreeDataViewController)
        InitializeComponent()
        _ruleTree = rt
        _dataViewCache = dvt

    End Sub

    Private _dataViewCache As RuleTreeDataViewController
    Private _ruleTree As RuleTree
    ''' <summary>
    ''' Set after the first Load so that later Load events do not rebuild the layout a second time.
    ''' </summary>
    Private _loaded As Boolean

    ''' <summary>
    ''' Created on the first rebuild that has a tree and reused afterwards; later rebuilds only
    ''' replace its Tree.
    ''' </summary>
    Private TreeLayoutControl As TreeLayoutUserControl
    ''' <summary>
    ''' Each of these dictionaries maps a rule identifier, or the tree identifier for the root, to
    ''' the one open window of that kind. The window's Tag holds the same key so its close handler
    ''' can remove the entry, and a repeated request brings the existing window to the front instead
    ''' of opening a second one.
    ''' </summary>
    Private OpenRuleDataForms As New Dictionary(Of String, Form)
    Private OpenRuleEditors As New Dictionary(Of String, Form)
    Private OpenRuleRulesEditors As New Dictionary(Of String, Form)
    Private OpenRuleAggregateEditors As New Dictionary(Of String, Form)

    ''' <summary>
    ''' These private events implement the interface events, so listeners subscribe through
    ''' IRuleTreeRuleEditor and IRuleTreeRuleCollectionEditor; the bubble methods further down raise
    ''' them.
    ''' </summary>
    Private Event RuleChanged As IRuleTreeRuleEditor.ChangedEventHandler Implements IRuleTreeRuleEditor.Changed
    Private Event RuleCollectionEditorChanged As IRuleTreeRuleCollectionEditor.ChangedEventHandler Implements IRuleTreeRuleCollectionEditor.Changed
    ''' <summary>
    ''' Summary control and layout node for each rule, plus the root under the tree identifier. Both
    ''' are emptied and refilled on every rebuild, and identifiers must be unique across the tree
    ''' and all rules, because filling uses Dictionary.Add, which throws on a duplicate key.
    ''' </summary>
    Private RuleControls As New Dictionary(Of String, UserControl)
    Private LayoutNodes As New Dictionary(Of String, TreeLayoutUserControl.TreeLayoutNode)


    Private Sub RuleTreeSplineEditorUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' In the designer there is no rule tree to show, so the rebuild is skipped.
            If DesignMode Then Exit Sub
            If Not _loaded Then
                populateRuleTree()
            End If
            _loaded = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateRuleTree()
        Try
            ' Clearing first is required because the build below uses Add; stale keys from the
            ' previous rebuild would make it throw on the first rule.
            RuleControls.Clear()
            LayoutNodes.Clear()
            If Me.RuleTree Is Nothing Then Exit Sub
            Dim tree As TreeLayoutUserControl.TreeLayout = buildTreeLayout(Me.RuleTree)
            ' The flow direction handler is attached only where the layout control is created, so
            ' repeated rebuilds do not attach it again.
            If TreeLayoutControl Is Nothing Then
                TreeLayoutControl = New TreeLayoutUserControl(tree)
                TreeLayoutControl.Dock = DockStyle.Fill
                Me.Controls.Add(TreeLayoutControl)
                AddHandler TreeLayoutControl.TreeLayoutFlowDirectionChanged, AddressOf TreeLayoutFlowDirectionChangedHandler
            Else
                TreeLayoutControl.Tree = tree
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the direction chosen in the layout control into the tree's display settings, so it is
    ''' saved with the tree and reused by the next rebuild. It then tells listeners with no rule and
    ''' False, and rebuilds.
    ''' </summary>
    Private Sub TreeLayoutFlowDirectionChangedHandler(ByVal sender As Object, ByVal tree As TreeLayoutUserControl.TreeLayout)
        Try
            Me.RuleTree.DisplaySettings.LayoutFlowDirection = tree.LayoutFlowDirection
            bubbleIRuleTreeRuleEditorChanged(Me, New RuleTreeRuleEditorChangedArgs(Nothing, False))
            Refresh()
        Catch ex As Exception 'ignore
        End Try
    End Sub

    ''' <summary>
    ''' populateRuleTree passes Me.RuleTree, so the root editor and the layout built from rt
    ''' describe the same tree. The root node has no parent, and each top-level rule becomes a
    ''' subtree under it.
    ''' </summary>
    Private Function buildTreeLayout(ByVal rt As Replay.RuleTree) As Replay.TreeLayoutUserControl.TreeLayout
        Dim rtre As UserControl = buildRuleEditor(Me.RuleTree)
        RuleControls.Add(Me.RuleTree.Identifier, rtre)
        Dim root As New TreeLayoutUserControl.TreeLayout
        root.Root = New TreeLayoutUserControl.TreeLayoutNode(Nothing, New ControlResizeBorder(rtre))
        root.LayoutFlowDirection = Me.RuleTree.DisplaySettings.LayoutFlowDirection
        LayoutNodes.Add(rt.Identifier, root.Root)
        For Each rtr As RuleTreeRule In rt.Rules
            buildSubTreeLayoutNodes(root.Root, rtr)
        Next
        Return root
    End Function

    ''' <summary>
    ''' Recursive, depth-first: registers the rule's summary control and layout node, appends the
    ''' node to its parent, then descends into the rule's child rules. A rule with children A and B
    ''' yields the nodes rule, A, A's descendants, B, B's descendants, in that order.
    ''' </summary>
    Private Sub buildSubTreeLayoutNodes(ByVal tlnParent As TreeLayoutUserControl.TreeLayoutNode, ByVal rtr As Replay.RuleTreeRule)
        Dim rtre As UserControl = buildRuleEditor(rtr)
        Dim rc As New ControlResizeBorder(rtre)
        RuleControls.Add(rtr.Identifier, rtre)
        Dim tln As New TreeLayoutUserControl.TreeLayoutNode(tlnParent, rc)
        LayoutNodes.Add(rtr.Identifier, tln)
        tlnParent.Nodes.Add(tln)
        For Each rtr2 As RuleTreeRule In rtr.Rules
            buildSubTreeLayoutNodes(tln, rtr2)
        Next
    End Sub

    Public Overrides Sub Refresh()
        Try
            populateRuleTree()
        Catch
        End Try
    End Sub

    Private Sub addRuleTreeNode(ByVal tnc As TreeNodeCollection, _
                                ByVal rules As RuleTreeRuleCollection)
        For Each r As RuleTreeRule In rules
            Dim tn As TreeNode = addRuleTreeNode(tnc, r)
            Me.addRuleTreeNode(tn.Nodes, r.Rules)
        Next
    End Sub

    Private Function addRuleTreeNode(ByVal tnc As TreeNodeCollection, _
                                     ByVal r As RuleTreeRule) As TreeNode
        Dim nti As Integer = If(TypeOf r Is RuleTreeElseRule, 2, 1)
        Dim tn As TreeNode = TreeViewHelper.CreateTreeNode(RuleNodeDescription(r), r, nti)
        tn.Checked = r.ExportRows
        tnc.Add(tn)
        Return tn
    End Function

    Private Function RootDescription() As String
        If DataViewCache.DataTable Is Nothing Then Return "All"
        Return "(" & DataViewCache.DataTable.Rows.Count & ") All"
    End Function

    Private Function RuleNodeDescription(ByVal rule As Replay.RuleTreeRule) As String
        Dim rowCount As Integer = -1
        Dim dv As DataView = DataViewCache.TryGetDataView(rule)
        If Not dv Is Nothing Then
            rowCount = dv.Count
        End If
        If rowCount >= 0 Then
            Return "(" & rowCount & ") " & rule.Description
        Else
            Return rule.Description

        End If
    End Function


    ''' <summary>
    ''' A rule's summary control forwards its own Changed event straight out through the interface
    ''' event, without refreshing anything here. The tree's summary control, built below, has no
    ''' Changed handler attached.
    ''' </summary>
    Private Overloads Function buildRuleEditor(ByVal rule As Replay.RuleTreeRule) As System.Windows.Forms.UserControl
        Try
            Dim r As New RuleTreeStatisticsSummaryUserControl(rule, _dataViewCache)
            addRuleEditorHandlers(r)
            AddHandler r.Changed, AddressOf bubbleIRuleTreeRuleEditorChanged
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Routes every action a summary control can request to this class. Each handler receives the
    ''' rule, and handlers treat a Nothing rule as the tree root.
    ''' </summary>
    Private Sub addRuleEditorHandlers(ByVal editor As RuleTreeStatisticsSummaryUserControl)
        AddHandler editor.AddRuleConditionRequested, AddressOf AddChildRuleRequestedHandler
        AddHandler editor.AddElseRuleRequested, AddressOf AddElseRuleRequestedHandler
        AddHandler editor.AddSeparatorRuleRequested, AddressOf AddSeparatorRuleRequestedHandler
        AddHandler editor.DeleteRuleRequested, AddressOf DeleteRuleHandler
        AddHandler editor.ClipboardPasteRequested, AddressOf PasteRequestedHandler
        AddHandler editor.ClipboardCopyRequested, AddressOf CopyRequestedHandler

        AddHandler editor.EditRuleRequested, AddressOf EditRuleConditionsHandler
        AddHandler editor.EditRuleRulesRequested, AddressOf EditRuleRulesHandler
        AddHandler editor.EditAggregatesRequested, AddressOf EditRuleAggregatesHandler
        AddHandler editor.ShowDataRequested, AddressOf ShowDataForRuleHandler
    End Sub

    Private Overloads Function buildRuleEditor(ByVal ruleTree As Replay.RuleTree) As System.Windows.Forms.UserControl
        Try
            Dim r As New RuleTreeStatisticsSummaryUserControl(ruleTree, _dataViewCache)
            addRuleEditorHandlers(r)
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function getParentRuleTreeRuleCollection(ByVal tag As Object) As RuleTreeRuleCollection
        If TypeOf tag Is RuleTree Then Return DirectCast(tag, RuleTree).Rules
        If TypeOf tag Is RuleTreeRule Then
            Dim r As RuleTreeRule = DirectCast(tag, RuleTreeRule)
            If Not r.Parent Is Nothing Then
                Return r.Parent.Rules
            Else
                Return r.RuleTree.Rules
            End If
        End If
        Return Nothing
    End Function

    Private Function getRuleTreeRuleCollection(ByVal tag As Object) As RuleTreeRuleCollection
        If TypeOf tag Is RuleTree Then Return DirectCast(tag, RuleTree).Rules
        If TypeOf tag Is RuleTreeRule Then
            Return DirectCast(tag, RuleTreeRule).Rules
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' For a rule, opens a rows window built from the source object's handle, the tree, the rule
    ''' and its current data view. For the root it opens the default editor for the source object
    ''' instead; that window is not recorded, so each request opens it again.
    ''' </summary>
    Private Sub ShowDataForRuleHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            If Not OpenRuleDataForms.TryGetValue(ident, found) Then
                If rule Is Nothing Then
                    EditorFormFactory.OpenDefaultEditor(Me.DataViewCache.SourceObject)
                    Return
                End If
                Dim rtr As New RuleTreeRuleResultUserControl(Me.DataViewCache.SourceObject.CreateHandle(), Me.RuleTree, rule, Me.DataViewCache.TryGetDataView(rule))
                Dim w As New UserControlHostForm(rule.Description & " Rows", rtr)
                ' Rule windows are opened as siblings of this control's form under the same MDI
                ' parent.
                w.MdiParent = Me.ParentForm.MdiParent
                w.Tag = ident
                AddHandler w.FormClosed, AddressOf showRowsFormClosed
                OpenRuleDataForms.Add(ident, w)
                w.Show()

            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(found)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removing the key lets the next request for this rule open a fresh window.
    ''' </summary>
    Private Sub showRowsFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Try
            OpenRuleDataForms.Remove(DirectCast(sender, Form).Tag)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Gives an open rows window the rule's current data view after a change. It relies on the
    ''' hosted result control being the form's first control. Because root requests never record a
    ''' rows window, a Nothing rule finds no entry here.
    ''' </summary>
    Private Sub RefreshShowDataForRule(ByVal rule As Replay.RuleTreeRule)
        Try
            Dim ident As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            If OpenRuleDataForms.ContainsKey(ident) Then
                Dim rtr As RuleTreeRuleResultUserControl = DirectCast(OpenRuleDataForms(ident).Controls(0), RuleTreeRuleResultUserControl)
                rtr.RuleChanged(Me.DataViewCache.TryGetDataView(rule))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Conditional rules get the conditional editor, whose add-condition requests go through
    ''' EditRuleAddChildRuleRequestedHandler. Any other rule, or the root passed as Nothing, gets
    ''' the general rule editor. Both editors report changes to IRuleTreeRuleEditorChanged, so an
    ''' edit refreshes the matching summary control and the open windows.
    ''' </summary>
    Private Sub EditRuleConditionsHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String
            Dim identdesc As String
            Dim ruleEditor As UserControl
            If rule Is Nothing Then
                ident = RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            If rule Is Nothing Then
                identdesc = RuleTree.Description
            Else
                identdesc = rule.Description
            End If
            If Not OpenRuleEditors.TryGetValue(ident, found) Then
                If Not rule Is Nothing AndAlso TypeOf rule Is RuleTreeConditionalRule Then
                    ruleEditor = New RuleTreeConditionalRuleUserControl(DirectCast(rule, RuleTreeConditionalRule))
                    AddHandler DirectCast(ruleEditor, RuleTreeConditionalRuleUserControl).AddRuleConditionRequested, AddressOf EditRuleAddChildRuleRequestedHandler
                Else
                    ruleEditor = New RuleTreeRuleUserControl(rule)
                End If
                AddHandler DirectCast(ruleEditor, IRuleTreeRuleEditor).Changed, AddressOf IRuleTreeRuleEditorChanged
                found = New UserControlHostForm(identdesc, ruleEditor)
                found.MdiParent = Me.ParentForm.MdiParent
                OpenRuleEditors.Add(ident, found)
                found.Tag = ident
                AddHandler found.FormClosing, AddressOf ruleEditorFormClosing
                found.Show()
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(found)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the first hosted control is refreshed, which is the editor that
    ''' EditRuleConditionsHandler placed in the form.
    ''' </summary>
    Private Sub RefreshRuleEditorForm(ByVal rule As Replay.RuleTreeRule)
        Try
            Dim ident As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            Dim f As Form = Nothing
            If OpenRuleEditors.TryGetValue(ident, f) Then
                f.Controls.Item(0).Refresh() 'cludgy
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ruleEditorFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Try
            OpenRuleEditors.Remove(DirectCast(sender, Form).Tag)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the rule's summary control so the add panel is opened with the same sender as a
    ''' request from the layout. If the rule has no control, the lookup throws KeyNotFoundException
    ''' and the request is dropped by the Catch.
    ''' </summary>
    Private Sub EditRuleAddChildRuleRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim ident As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            AddChildRuleRequestedHandler(RuleControls(ident), rule)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the new rule panel for the rule, or for the root when rule is Nothing, one window per
    ''' key. Its changes go through the same handlers as the other editors, and rules it asks to
    ''' have edited open in the rule editor. The panel closes its window when it completes.
    ''' </summary>
    Private Sub AddChildRuleRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String = If(rule Is Nothing, Me.RuleTree.Identifier, rule.Identifier)
            If Not OpenRuleAddEditors.TryGetValue(ident, found) Then
                Dim addControl As RuleTreeNewRuleUserControl
                If rule Is Nothing Then
                    addControl = New RuleTreeNewRuleUserControl(DataViewCache, Me.RuleTree)
                Else
                    addControl = New RuleTreeNewRuleUserControl(DataViewCache, rule)
                End If
                ' Complete closes the hosting form through addConditionComplete, and FormClosed
                ' below then frees the key.
                AddHandler addControl.Complete, AddressOf addConditionComplete
                AddHandler addControl.EditRuleRequested, AddressOf EditRuleConditionsHandler
                AddHandler DirectCast(addControl, IRuleTreeRuleEditor).Changed, AddressOf IRuleTreeRuleEditorChanged
                AddHandler DirectCast(addControl, IRuleTreeRuleCollectionEditor).Changed, AddressOf IRuleTreeRuleCollectionEditorChanged
                found = New UserControlHostForm("Add to " & If(rule Is Nothing, RuleTree.Description, rule.Description), addControl)
                found.MdiParent = Me.ParentForm.MdiParent
                OpenRuleAddEditors.Add(ident, found)
                found.Tag = ident
                AddHandler found.FormClosed, AddressOf addConditionFormClosed
                found.Show()
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(found)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the sub rules editor on the rule's children, or the top-level rules when rule is
    ''' Nothing. It writes back only on OK, and its Changed event rebuilds the layout.
    ''' </summary>
    Private Sub EditRuleRulesHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String = If(rule Is Nothing, Me.RuleTree.Identifier, rule.Identifier)
            If Not OpenRuleRulesEditors.TryGetValue(ident, found) Then
                ' The editor form works on the rule's own child collection, or on the top-level
                ' rules for the root.
                Dim identdesc As String = If(rule Is Nothing, RuleTree.Description, rule.Description)
                found = New RuleTreeRuleCollectionEditorForm(identdesc, If(rule Is Nothing, Me.RuleTree.Rules, rule.Rules), DataViewCache)
                AddHandler DirectCast(found, IRuleTreeRuleCollectionEditor).Changed, AddressOf IRuleTreeRuleCollectionEditorChanged
                found.MdiParent = Me.ParentForm.MdiParent
                OpenRuleRulesEditors.Add(ident, found)
                found.Tag = ident
                ' This handler is attached to FormClosing, so the key is freed as soon as closing
                ' starts.
                AddHandler found.FormClosing, AddressOf ruleRulesEditorFormClosed
                found.Show()
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(found)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the whole editor form, so it can show child rules that were added or removed.
    ''' </summary>
    Private Sub RefreshRuleRulesEditorForm(ByVal rule As Replay.RuleTreeRule)
        Try
            Dim ident As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            Dim f As Form = Nothing
            If OpenRuleRulesEditors.TryGetValue(ident, f) Then
                f.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ruleRulesEditorFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Try
            OpenRuleRulesEditors.Remove(DirectCast(sender, Form).Tag)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The aggregate editor receives the controller's data table along with the rule or the tree.
    ''' Its Changed event goes through IRuleTreeRuleEditorChanged like the other editors.
    ''' </summary>
    Private Sub EditRuleAggregatesHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String
            Dim identdesc As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            If Not OpenRuleAggregateEditors.TryGetValue(ident, found) Then
                If rule Is Nothing Then
                    identdesc = RuleTree.Description & " aggregates"
                Else
                    identdesc = rule.Description & " aggregates"
                End If
                Dim aggControl As UserControl = Nothing
                If rule Is Nothing Then
                    aggControl = New RuleTreeDataAggregateUserControl(Me.RuleTree, DataViewCache.DataTable)
                Else
                    aggControl = New RuleTreeDataAggregateUserControl(rule, DataViewCache.DataTable)
                End If
                AddHandler DirectCast(aggControl, IRuleTreeRuleEditor).Changed, AddressOf IRuleTreeRuleEditorChanged
                found = New UserControlHostForm(identdesc, aggControl)
                found.MdiParent = ParentForm.MdiParent
                OpenRuleAggregateEditors.Add(ident, found)
                found.Tag = ident
                AddHandler found.FormClosing, AddressOf ruleAggregatesEditorFormClosed
                found.Show()
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(found)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ruleAggregatesEditorFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Try
            OpenRuleAggregateEditors.Remove(DirectCast(sender, Form).Tag)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both branches ask for confirmation first, and Cancel leaves everything unchanged. For the
    ''' root, every top-level rule is removed, the editors of the whole tree are closed, and the
    ''' layout root loses all its child nodes. For a rule, it is removed from its parent's
    ''' collection, or from the top level when it has no parent, and its layout node is deleted. The
    ''' collection change handler then rebuilds the layout.
    ''' </summary>
    Private Sub DeleteRuleHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim found As Form = Nothing
            Dim ident As String
            Dim identdesc As String
            If rule Is Nothing Then
                ident = Me.RuleTree.Identifier
            Else
                ident = rule.Identifier
            End If
            If rule Is Nothing Then
                identdesc = RuleTree.Description
            Else
                identdesc = rule.Description
            End If
            If rule Is Nothing Then
                Dim choice = MessageBoxes.DeleteAllRulesOKCancel()
                If choice <> MsgBoxResult.Ok Then Exit Sub
                ' Editors are closed before Clear, because CloseOpenEditors finds the descendants'
                ' windows by walking the rules that Clear removes.
                CloseOpenEditors(Nothing)
                Me.RuleTree.Rules.Clear()
                TreeLayoutControl.Tree.Root.Nodes.Clear()
                IRuleTreeRuleCollectionEditorChanged(Me, Me.RuleTree.Rules)
            Else
                Dim choice = MessageBoxes.DeleteRuleAndChildrenOKCancel(rule)
                If choice <> MsgBoxResult.Ok Then Exit Sub
                Dim rc = If(rule.Parent Is Nothing, Me.RuleTree.Rules, rule.Parent.Rules)
                rc.Remove(rule)
                ' LayoutNodes still holds the removed rule here, because the dictionaries are only
                ' refilled by the rebuild that follows.
                TreeLayoutControl.Tree.Delete(LayoutNodes(ident))
                IRuleTreeRuleCollectionEditorChanged(Me, rc)
            End If
            ' The removed rule keeps its own child rules, so this still reaches and closes the
            ' windows of its whole subtree. For the root, the rules are already empty, so only
            ' windows keyed by the tree identifier are looked for again.
            CloseOpenEditors(rule)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes every tracked window, of any kind, for the rule and then recursively for all its
    ''' descendants. Passing Nothing means the root and the whole tree.
    ''' </summary>
    Private Sub CloseOpenEditors(ByVal rule As Replay.RuleTreeRule)
        Try
            Dim ident As String
            ident = If(rule Is Nothing, Me.RuleTree.Identifier, rule.Identifier)
            ' The windows are collected first and closed afterwards, because closing runs the
            ' close handlers, which remove entries from these same dictionaries. Removing entries
            ' while their keys are being enumerated would throw InvalidOperationException.
            Dim lf As New List(Of Form)
            Dim dl() As Dictionary(Of String, Form) = {OpenRuleAggregateEditors, OpenRuleDataForms, OpenRuleEditors, OpenRuleRulesEditors, OpenRuleAddEditors}
            For Each d As Dictionary(Of String, Form) In dl
                For Each k As String In d.Keys
                    If ident = k Then lf.Add(d(k))
                Next
            Next
            For Each f As Form In lf
                f.Close()
            Next
            Dim rc As RuleTreeRuleCollection = If(rule Is Nothing, Me.RuleTree.Rules, rule.Rules)
            For Each sr As RuleTreeRule In rc
                CloseOpenEditors(sr)
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The order matters. Listeners are told first; the controller then rebuilds the rule's cached
    ''' views when the args ask for it; only then are the summary controls and open windows
    ''' refreshed, so they read the new views. A Nothing rule refreshes from the root down.
    ''' </summary>
    Public Sub IRuleTreeRuleEditorChanged(ByVal sender As Object, ByVal args As Replay.RuleTreeRuleEditorChangedArgs)
        Try
            bubbleIRuleTreeRuleEditorChanged(sender, args)
            If args.RebuildViews Then Me.DataViewCache.RuleChanged(args.Rule)
            RefreshControls(args.Rule)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The collection's Rule is its owning rule, or Nothing for the top-level rules, which belong
    ''' to the layout root. Rules that have no summary control yet get layout nodes under that
    ''' owner. Else rules in the collection are refreshed without visiting their siblings, and the
    ''' full rebuild then replaces all controls and nodes. If the owner has no layout node, the
    ''' lookup throws and the remaining steps are skipped.
    ''' </summary>
    Public Sub IRuleTreeRuleCollectionEditorChanged(ByVal sender As Object, ByVal rules As Replay.RuleTreeRuleCollection)
        Try
            bubbleIRuleCollectionEditorChanged(sender, rules)
            DataViewCache.RuleCollectionChanged(rules)
            Dim rtr As RuleTreeRule = rules.Rule 'owning rule-if any
            Dim tln As TreeLayoutUserControl.TreeLayoutNode = If(rtr Is Nothing, TreeLayoutControl.Tree.Root, LayoutNodes(rtr.Identifier))
            For Each r As RuleTreeRule In rules
                If Not RuleControls.ContainsKey(r.Identifier) Then
                    buildSubTreeLayoutNodes(tln, r)
                End If
            Next
            For Each r As RuleTreeRule In rules
                If TypeOf r Is RuleTreeElseRule Then
                    RefreshControls(r, False)
                End If
            Next
            Refresh()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub RefreshControls(ByVal rtr As RuleTreeRule)
        RefreshControls(rtr, True)
    End Sub

    ''' <summary>
    ''' Refreshes the summary control, the rows window, the rule editor and the sub rules editor of
    ''' one rule, then of each descendant. Only the first call, with rootOfRefresh True, also
    ''' refreshes the else rules beside the rule, so a change to one rule updates its sibling else
    ''' rule as well. Example: rule A with siblings B and else rule E, and children A1 and A2. The
    ''' walk refreshes A, then E and its descendants, then A1 and A2 and theirs; B is not touched.
    ''' </summary>
    Private Sub RefreshControls(ByVal rtr As RuleTreeRule, ByVal rootOfRefresh As Boolean)
        Dim uc As UserControl = Nothing
        ' A Nothing rule stands for the root, so the walk covers every top-level rule and the
        ' whole tree below them.
        Dim rc As RuleTreeRuleCollection = If(rtr Is Nothing, Me.RuleTree.Rules, rtr.Rules)
        Dim ident As String = If(rtr Is Nothing, Me.RuleTree.Identifier, rtr.Identifier)
        If Me.RuleControls.TryGetValue(ident, uc) Then
            uc.Refresh()
        End If
        RefreshShowDataForRule(rtr)
        RefreshRuleEditorForm(rtr) 'rule may have changed
        RefreshRuleRulesEditorForm(rtr) 'rule rules may have changed
        If rootOfRefresh AndAlso Not rtr Is Nothing Then
            For Each r As RuleTreeRule In rtr.Siblings
                ' The rule itself is skipped so an else rule that started the refresh is not
                ' refreshed twice.
                If Not r Is rtr AndAlso TypeOf r Is RuleTreeElseRule Then
                    RefreshControls(r, False)
                End If
            Next
        End If
        ' The recursive calls pass False, so the sibling else rules are handled only once, at the
        ' top of the walk, and not again at every level.
        For Each r As RuleTreeRule In rc
            RefreshControls(r, False)
        Next
    End Sub

    ''' <summary>
    ''' Public so that other editors can forward their notifications through this control's
    ''' interface events.
    ''' </summary>
    Public Sub bubbleIRuleTreeRuleEditorChanged(ByVal sender As Object, ByVal args As Replay.RuleTreeRuleEditorChangedArgs)
        RaiseEvent RuleChanged(sender, args)
    End Sub
    Public Sub bubbleIRuleCollectionEditorChanged(ByVal sender As Object, ByVal rules As Replay.RuleTreeRuleCollection)
        RaiseEvent RuleCollectionEditorChanged(sender, rules)
    End Sub

    Public Event SelectedRuleChanged(ByVal rule As RuleTreeRule)

    Public ReadOnly Property SelectedRule() As RuleTreeRule
        Get
            Return Nothing
        End Get
    End Property

    Private Sub RulesTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.F5 Then
                Me.populateRuleTree()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A collection holds at most one else rule: if one is already there, the request does nothing.
    ''' The new else rule gets a deep copy of the parent's aggregate definitions, so it starts with
    ''' the same aggregates but editing them later does not change the parent's.
    ''' </summary>
    Private Sub AddElseRuleRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim rc As RuleTreeRuleCollection = If(rule Is Nothing, Me.RuleTree.Rules, rule.Rules)
            Dim da As RuleTreeDataAggregateCollection = If(rule Is Nothing, Me.RuleTree.DataAggregates, rule.DataAggregates)
            For Each r As RuleTreeRule In rc
                If TypeOf r Is RuleTreeElseRule Then Exit Sub
            Next

            Dim ner As New RuleTreeElseRule
            ner.DataAggregates = da.DeepClone
            rc.Add(ner)
            ' Listeners hear of the change, and Refresh then rebuilds the layout to show the new
            ' rule.
            Me.bubbleIRuleCollectionEditorChanged(Me, rc)
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the else rule, any number of these plain rules can be added to the same collection.
    ''' Each one starts with a deep copy of the parent's aggregates.
    ''' </summary>
    Private Sub AddSeparatorRuleRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim rc As RuleTreeRuleCollection = If(rule Is Nothing, Me.RuleTree.Rules, rule.Rules)
            Dim da As RuleTreeDataAggregateCollection = If(rule Is Nothing, Me.RuleTree.DataAggregates, rule.DataAggregates)

            Dim nr As New RuleTreeRule("New Sub Tree")
            nr.DataAggregates = da.DeepClone
            rc.Add(nr)
            Me.bubbleIRuleCollectionEditorChanged(Me, rc)
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The sender is the add panel, and closing its form raises FormClosed, which runs
    ''' addConditionFormClosed and frees the window's key.
    ''' </summary>
    Private Sub addConditionComplete(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            DirectCast(sender, Control).FindForm.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub addConditionFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Try
            Me.OpenRuleAddEditors.Remove(DirectCast(sender, Form).Tag)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Although declared late, this field is initialised with the others before any constructor
    ''' body runs, so it is ready before any handler can use it.
    ''' </summary>
    Private OpenRuleAddEditors As New Dictionary(Of String, Form)


    Private Sub ChangeCheckedClassificationsMenuHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dlg As New TextBoxDialog("Change checked classification names", "<name>")
            If dlg.ShowDialog = DialogResult.OK Then
                ChangeCheckedClassifications(Me._ruleTree.Rules, dlg.Value)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ChangeCheckedClassifications(ByVal rc As RuleTreeRuleCollection, ByVal name As String)
        For Each rtr As RuleTreeRule In rc
            Try
                If rtr.ExportRows Then
                    rtr.ExportClassificationDescription = name
                    Me.IRuleTreeRuleEditorChanged(Me, New RuleTreeRuleEditorChangedArgs(rtr, False))
                    Dim _uc As UserControl = Nothing
                    If Me.RuleControls.TryGetValue(rtr.Identifier, _uc) Then
                        _uc.Refresh()
                    End If
                End If
                ChangeCheckedClassifications(rtr.Rules, name)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub CopyRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The clipboard is read first as a whole tree, whose top-level rules are pasted. If that
    ''' fails, it is read as a single rule, which is wrapped in a one-rule collection. If neither is
    ''' there, nothing happens. The rules go under the given rule, or at the top level when it is
    ''' Nothing.
    ''' </summary>
    Private Sub PasteRequestedHandler(ByVal sender As Object, ByVal rule As Replay.RuleTreeRule)
        Try
            Dim rtf As RuleTree = DragDropHelper.TryGetRuleTree(System.Windows.Forms.Clipboard.GetDataObject)
            Dim rc As RuleTreeRuleCollection = Nothing
            If Not rtf Is Nothing Then
                rc = rtf.Rules
            Else
                Dim r As RuleTreeRule = DragDropHelper.TryGetRuleTreeRule(Clipboard.GetDataObject)
                If Not r Is Nothing Then
                    rc = New RuleTreeRuleCollection(r)
                End If
            End If
            If rc Is Nothing Then Exit Sub
            Dim ident As String = If(rule Is Nothing, Me.RuleTree.Identifier, rule.Identifier)
            Dim ruleParentCollection As RuleTreeRuleCollection = If(rule Is Nothing, Me.RuleTree.Rules, rule.Rules)
            Dim tln As TreeLayoutUserControl.TreeLayoutNode = LayoutNodes(ident)
            ' Only when a whole tree is pasted into an empty root are the tree's aggregate
            ' definitions copied, as a deep clone, so the pasted rules match their aggregates.
            If rule Is Nothing AndAlso Not rtf Is Nothing AndAlso Me.RuleTree.Rules.Count = 0 Then
                Me.RuleTree.DataAggregates = rtf.DataAggregates.DeepClone
            End If
            For Each r0 As RuleTreeRule In rc
                ' Each rule is deep cloned, so the tree never shares rule objects with the
                ' clipboard data, and pasting the same data twice gives two separate copies.
                Dim r As RuleTreeRule = r0.DeepClone
                ruleParentCollection.Add(r)
                ' Each clone is added to the rules before its layout is built. If a clone's
                ' identifier is already registered, the build throws, and the remaining rules as
                ' well as the notification are skipped.
                Me.buildSubTreeLayoutNodes(tln, r)
            Next
            bubbleIRuleCollectionEditorChanged(Me, ruleParentCollection)
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload matches FormClosedEventHandler, so it can be attached to the containing form's
    ''' FormClosed event; the overload without parameters is for direct calls.
    ''' </summary>
    Public Sub ContainingFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        closeAllforms()
    End Sub

    Public Sub ContainingFormClosed()
        closeAllforms()
    End Sub
    ''' <summary>
    ''' Closes every tracked window of all five kinds. As in CloseOpenEditors, the windows are
    ''' copied to a list first, because their close handlers remove them from the dictionaries.
    ''' </summary>
    Private Sub closeAllforms()
        Try
            Dim dl() As Dictionary(Of String, Form) = {OpenRuleAggregateEditors, OpenRuleDataForms, OpenRuleEditors, OpenRuleRulesEditors, OpenRuleAddEditors}
            Dim l As New List(Of Form)
            For Each d As Dictionary(Of String, Form) In dl
                For Each f As Form In d.Values
                    l.Add(f)
                Next
            Next
            For Each f As Form In l
                ' Each window is closed in its own Try, so one window that fails to close does not
                ' stop the others from closing.
                Try
                    f.Close()
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
