' Shows one data source's metadata as a tree that is built lazily, and starts SQL, aggregate,
' pattern, snapshot and profiling tools for the node the user picks. Load checks the connection,
' takes the data source's metadata caching provider, listens for its AfterRefresh event and builds
' the root level. It then walks down to the starting object, or to the data source's schema or
' catalog. Selecting a childless node fetches and appends its children, so expanding by search
' relies on each selection raising AfterSelect. ClearCache records the expanded and selected
' objects, refreshes the cache and walks back down to each of them.
#Region " Imports "
Imports System.Windows.Forms
#End Region

Public Class DataSourceObjectBrowserForm
    Implements IVisualPropertyMemento

#Region " Constructors "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Load and connectionFailPrompt both use _ds with no null check, so this overload guarantees
    ''' that it is set.
    ''' </summary>
    Public Sub New(ByVal ds As DataSource)
        Me.New()
        If ds Is Nothing Then
            Throw New ArgumentException("DataSource cannot be Nothing")
        End If
        _ds = ds
    End Sub

    ''' <summary>
    ''' The object is only stored here; Load searches for it once the root level exists.
    ''' </summary>
    Public Sub New(ByVal ds As DataSource, ByVal selectedObject As AnsiMetaDataObject)
        Me.New(ds)
        Me._initSearchObject = selectedObject
    End Sub

#End Region

#Region " Instance Variables "
    ''' <summary>
    ''' Stays Nothing until Load gets past VerifyConnection, so State and the handlers that read it
    ''' fail before then.
    ''' </summary>
    Private _metaData As DataSourceMetaDataCachingProvider
    Private _ds As DataSource
    Private _initSearchObject As AnsiMetaDataObject
    ''' <summary>
    ''' Icon used for schema nodes in place of the schema level's own icon when the data source has
    ''' implicit schema-owned objects.
    ''' </summary>
    Private _ownerIconIndex As Integer = 5
    ''' <summary>
    ''' Set to True by MouseUp around its own selection, so that selectNode loads children without
    ''' expanding the node. Cleared again after every AfterSelect.
    ''' </summary>
    Private _supressExpand As Boolean
#End Region

    ''' <summary>
    ''' If Load failed before AddHandler, _metaData may still be Nothing; the exception that
    ''' RemoveHandler then raises is absorbed here.
    ''' </summary>
    Private Sub DataSourceObjectBrowserForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            RemoveHandler _metaData.AfterRefresh, AddressOf cacheRefreshHandler
        Catch ex As Exception
            'wasn't there to be removed
        End Try
    End Sub

    ''' <summary>
    ''' The connection is verified first, so a failure reaches connectionFailPrompt before any
    ''' handler is attached or any tree is built. The handler is attached before populateRoot, so
    ''' later cache refreshes rebuild the root.
    ''' </summary>
    Private Sub DataSourceObjectBrowserForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim ds As DataSource = _ds
            ds.AccessFactory.VerifyConnection()
            _metaData = ds.MetaData
            AddHandler _metaData.AfterRefresh, AddressOf cacheRefreshHandler
            populateTitle()
            populateRoot()
            If Not _initSearchObject Is Nothing Then
                expandingSearch(DataSourceTreeView.Nodes, _initSearchObject)
            Else
                ' A search object is built with only the schema and/or catalog filled in, and
                ' expandingSearch uses it to walk from the root toward that node.
                If TypeOf Me._ds Is ISchema OrElse TypeOf Me._ds Is ICatalog _
                 Then
                    Dim ao As New AnsiMetaDataObject
                    Dim sams As ISchema = TryCast(Me._ds, ISchema)
                    If Not sams Is Nothing Then
                        ao.Schema = sams.Schema
                    End If
                    Dim cams As ICatalog = TryCast(Me._ds, ICatalog)
                    If Not cams Is Nothing Then
                        ao.Catalog = cams.Catalog
                    End If
                    expandingSearch(Me.DataSourceTreeView.Nodes, ao)
                Else
                    ' With no target, only the top level is expanded, which shows the children
                    ' that populateRoot has already added.
                    For Each tn As TreeNode In Me.DataSourceTreeView.Nodes
                        tn.Expand()
                    Next
                End If
            End If
        Catch ex As Exception
            connectionFailPrompt(ex)
        End Try
    End Sub

    Private Sub populateTitle()
        Me.Text = _metaData.DataSource.ToString
    End Sub

    ''' <summary>
    ''' A cancelled password prompt goes to its own message overload. In every case the title is
    ''' marked as failed and the exception is logged.
    ''' </summary>
    Private Sub connectionFailPrompt(ByVal ex As Exception)
        If TypeOf ex Is PasswordChallengeCancelledException Then
            MessageBoxes.DataSourceConnectionFailed(_ds, CType(ex, PasswordChallengeCancelledException))
        Else
            MessageBoxes.DataSourceConnectionFailed(_ds, ex)
        End If
        Me.Text = Me._ds.ToString & " Connection Failed"
        TraceLog.Log(ex)
    End Sub

    ''' <summary>
    ''' Depth-first search that follows a single path. At each level the first node whose tag equals
    ''' searchFor is selected, expanded and returned. The first node for which
    ''' searchFor.IsSubObject(mdo) is true is selected and descended into without trying its later
    ''' siblings. Setting SelectedNode raises AfterSelect, which loads a childless node's children,
    ''' so tn.Nodes is filled before the recursion reads it. Returns Nothing when nothing matches or
    ''' when anything throws.
    ''' </summary>
    Private Function expandingSearch(ByVal tnc As TreeNodeCollection, ByVal searchFor As AnsiMetaDataObject) As TreeNode
        Try
            If tnc Is Nothing Then Return Nothing
            For Each tn As TreeNode In tnc
                Dim ob As Object = tn.Tag
                If TypeOf ob Is AnsiMetaDataObject Then
                    Dim mdo As AnsiMetaDataObject = CType(ob, AnsiMetaDataObject)
                    If mdo.Equals(searchFor) Then
                        tn.TreeView.SelectedNode = tn
                        tn.Expand()
                        Return tn
                    ElseIf searchFor.IsSubObject(mdo) Then
                        tn.TreeView.SelectedNode = tn
                        tn.Expand()
                        Return expandingSearch(tn.Nodes, searchFor)
                    End If
                Else
                    ' A node whose tag is not a metadata object, such as the root tagged with the
                    ' DataSource, is always descended into straight away.
                    tn.TreeView.SelectedNode = tn
                    tn.Expand()
                    Return expandingSearch(tn.Nodes, searchFor)
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the tree whenever the cache reports a refresh. Expansion is lost here, and
    ''' ClearCache restores it afterwards.
    ''' </summary>
    Private Sub cacheRefreshHandler()
        Try
            populateRoot()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch: a root node tagged with the DataSource and given icon 0,
    ''' plus the top-level metadata objects. EndUpdate in Finally keeps BeginUpdate balanced even
    ''' when fetching the metadata fails.
    ''' </summary>
    Private Sub populateRoot()
        Try
            DataSourceTreeView.BeginUpdate()
            DataSourceTreeView.Nodes.Clear()
            Dim tn As TreeNode = TreeViewHelper.CreateTreeNode(_metaData.DataSource.ToString, _metaData.DataSource, 0)
            DataSourceTreeView.Nodes.Add(tn)
            Dim tmdoc As AnsiMetaDataObjectCollection = _metaData.MetaData()
            If tmdoc.Count > 0 Then
                buildSubTree(tn, tmdoc)
                ' The root's icon is taken from the first child's level minus one. For example, a
                ' level worth 3 gives icon 2, while a level worth 0 gives -1, so the root keeps
                ' icon 0.
                Dim ii As Integer = CInt(tmdoc(0).ObjectType) - 1
                If ii >= 0 Then
                    tn.SelectedImageIndex = ii
                    tn.ImageIndex = ii
                End If
            End If
        Catch ex As Exception
            connectionFailPrompt(ex)
        Finally
            DataSourceTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The icon index is the object's level converted to an integer, except for the schema-owner
    ''' case.
    ''' </summary>
    Private Function iconIndex(ByVal ao As AnsiMetaDataObject) As Integer
        If (ao.ObjectType = AnsiMetaDataObject.Level.Schema AndAlso _metaData.DataSource.HasImplicitSchemaOwnedObjects) Then
            Return _ownerIconIndex
        Else
            Return CInt(ao.ObjectType)
        End If
    End Function
    ''' <summary>
    ''' Fires for user clicks and also for the selections made in code by expandingSearch and
    ''' MouseUp, so children load in both cases.
    ''' </summary>
    Private Sub DataSourceTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataSourceTreeView.AfterSelect
        Try
            selectNode(Me.DataSourceTreeView.SelectedNode)
            _supressExpand = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lazy loading. A node that already has children is never queried again, but a query that
    ''' returned an empty collection is retried on the next selection. The root's tag is a
    ''' DataSource, so TryCast gives Nothing and nothing happens; its children come from
    ''' populateRoot.
    ''' </summary>
    Private Sub selectNode(ByVal tn As TreeNode)
        Try
            If tn.Nodes.Count > 0 Then
                Exit Sub
            End If
            Dim ao As AnsiMetaDataObject = TryCast(tn.Tag, AnsiMetaDataObject)
            If Not ao Is Nothing Then
                ' Columns are treated as leaves and never queried.
                If ao.ObjectType = AnsiMetaDataObject.Level.Column Then
                    Exit Sub
                End If
                Dim children As AnsiMetaDataObjectCollection = _metaData.MetaData(ao)
                If Not children Is Nothing Then
                    buildSubTree(tn, children)
                    If Not _supressExpand Then
                        tn.Expand()
                    End If
                End If
            End If
        Catch ex As Exception
            connectionFailPrompt(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends to the node without clearing it, so callers only pass empty nodes: populateRoot
    ''' after Clear, and selectNode when Nodes.Count is 0.
    ''' </summary>
    Private Sub buildSubTree(ByVal tn As TreeNode, ByVal children As AnsiMetaDataObjectCollection)
        Dim nodeText As String
        For Each ao As AnsiMetaDataObject In children
            ' For example, Name "ID" with DataType "INT" gives "ID   INT"; with no data type the
            ' node shows only the name.
            If ao.DataType <> "" Then
                nodeText = ao.Name & "   " & ao.DataType
            Else
                nodeText = ao.Name
            End If

            tn.Nodes.Add(TreeViewHelper.CreateTreeNode(nodeText, ao, iconIndex(ao)))
        Next
        populateTitle()
    End Sub

#Region " Drag'n'Drop "
    ''' <summary>
    ''' Accepts a whole rule tree, or a single rule wrapped in a new tree. A drop on a node without
    ''' a metadata tag, or away from any node, fails the cast and is ignored. The command and the
    ''' mapping form each get their own truncated clone, and the form gets a clone of the data
    ''' source.
    ''' </summary>
    Private Sub DataSourceTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataSourceTreeView.DragDrop
        Try
            Dim ruleTree As RuleTree = DragDropHelper.TryGetRuleTree(e.Data)
            If ruleTree Is Nothing Then
                Dim ruleTreeRule As RuleTreeRule = DragDropHelper.TryGetRuleTreeRule(e.Data)
                If Not ruleTreeRule Is Nothing Then
                    ruleTree = New RuleTree()
                    ruleTree.Rules.Add(ruleTreeRule)
                End If
            End If

            Dim node As TreeNode = TreeViewHelper.GetNodeAtPoint(DataSourceTreeView, e)
            Dim target As AnsiMetaDataObject = CType(node.Tag, AnsiMetaDataObject)

            If Not ruleTree Is Nothing Then
                Dim cootfc As DataSourceRuleTreeCommand = New DataSourceRuleTreeCommand(Nothing, target.CloneAndTruncate(AnsiMetaDataObject.Level.Column), ruleTree)
                Dim mpf As RepositoryObjectMappingForm = New RepositoryObjectMappingForm(Replay.Repository.DefaultRepository, cootfc)
                mpf.DefaultDataSource = CType(Me._ds.Clone, DataSource)
                mpf.DefaultAnsiObject = target.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
                mpf.MdiParent = Me.MdiParent
                mpf.Show()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only rule trees or single rules switch the effect to Copy; for any other data Effect is left
    ''' as it was.
    ''' </summary>
    Private Sub DataSourceTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataSourceTreeView.DragEnter
        Try
            Dim ruleTree As Object = DragDropHelper.TryGetRuleTree(e.Data)
            If ruleTree Is Nothing Then
                ruleTree = DragDropHelper.TryGetRuleTreeRule(e.Data)
            End If
            If Not ruleTree Is Nothing Then
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataSourceTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles DataSourceTreeView.ItemDrag
        Try
            DoDragDrop(buildClipboardDataObject(CType(e.Item, TreeNode)), DragDropEffects.All)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Carries the metadata object itself and its SQL text as rendered by the data source's
    ''' dialect, so a drop target or paste can take either format. The root node fails the cast and
    ''' gives Nothing.
    ''' </summary>
    Private Function buildClipboardDataObject(ByVal tn As TreeNode) As DataObject
        Try
            Dim ao As AnsiMetaDataObject = CType(tn.Tag, AnsiMetaDataObject)
            Dim cbd As New DataObject(ao)
            cbd.SetData(ao.ToString(_metaData.DataSource.LanguageFactory))
            Return cbd
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Ctrl+C copies the selected node the same way a drag does. F5 runs the same refresh as the
    ''' context menu's Refresh item.
    ''' </summary>
    Private Sub DataSourceTreeView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DataSourceTreeView.KeyDown
        Try
            If e.KeyCode = Keys.C AndAlso e.Control Then
                Clipboard.SetDataObject(buildClipboardDataObject(DataSourceTreeView.SelectedNode))
                e.Handled = True
            ElseIf e.KeyCode = Keys.F1 Then
                Try
                    ' The OLE explorer opens only for data sources that list the OLE driver; the
                    ' ADO browser opens either way. A failure in either is logged, and then
                    ' e.Handled is left False.
                    If Array.IndexOf(_ds.SupportedDrivers, DataSource.DriverTypeOle) >= 0 Then
                        Dim ole As New OleExplorer(_metaData.DataSource)
                        ole.MdiParent = MdiParent
                        ole.Show()
                    End If
                    Try
                        Dim ocmdcp As New OLEDbMetaDataCachingProvider(_metaData.DataSource)
                    Catch
                    End Try
                    Dim ad As New ADOMetadataBrowser(_metaData.DataSource)
                    ad.MdiParent = MdiParent
                    ad.Show()
                    e.Handled = True
                Catch ex As Exception
                    TraceLog.Log(ex)
                End Try
            ElseIf e.KeyCode = Keys.F5 Then
                ClearCache()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Right-click selects the node under the cursor first, so the menu's click handlers read
    ''' SelectedNode as that node. Because the flag is set, the selection loads the node's children
    ''' but does not expand it.
    ''' </summary>
    Private Sub DataSourceTreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataSourceTreeView.MouseUp
        Try
            Dim clickedOn As TreeNode = DataSourceTreeView.GetNodeAt(e.X, e.Y)
            If e.Button = MouseButtons.Right AndAlso Not IsNothing(clickedOn) Then
                _supressExpand = True
                clickedOn.TreeView.SelectedNode = clickedOn
                _supressExpand = False
                setupContextMenu(clickedOn).Show(CType(sender, TreeView), New System.Drawing.Point(e.X, e.Y))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The menu depends on the node's tag. Column and object levels get their own tools, any other
    ''' metadata level gets an empty menu, and nodes without a metadata tag, such as the root, get a
    ''' connection-level SQL command and Refresh.
    ''' </summary>
    Private Function setupContextMenu(ByVal tn As TreeNode) As ContextMenu
        Static editorText As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(DataSource))
        Dim tc As ContextMenu = New ContextMenu
        Dim mic As Menu.MenuItemCollection = tc.MenuItems

        If TypeOf tn.Tag Is AnsiMetaDataObject Then
            Dim ams As AnsiMetaDataObject = CType(tn.Tag, AnsiMetaDataObject)
            Select Case ams.ObjectType
                Case AnsiMetaDataObject.Level.Column
                    mic.Add("&New SQL Command...", AddressOf NewSqlCommand_Click)
                    mic.Add("&Aggregates...", AddressOf QuickAggregate_Click)
                    mic.Add("&List of Values", AddressOf QuickLOV_Click)
                    mic.Add("&Patterns", AddressOf QuickPattern_Click)
                Case AnsiMetaDataObject.Level.Object
                    mic.Add("&New SQL Command...", AddressOf NewSqlCommand_Click)
                    mic.Add("&Segment New Snapshot...", AddressOf NewSnapshotCommand_Click)
                    mic.Add("&Profile Wizard...", AddressOf QuickProfileWizzard_Click)
            End Select
        Else
            mic.Add("&New SQL Command...", AddressOf NewSqlCommandOnConnection)
            Dim mi As MenuItem
            mi = mic.Add("&Refresh", AddressOf ClearCache)
            mi.Shortcut = Shortcut.F5
        End If
        Return tc
    End Function

    ''' <summary>
    ''' Has the event-handler signature that the menu item needs.
    ''' </summary>
    Private Sub ClearCache(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearCache()
    End Sub

    ''' <summary>
    ''' Expanded nodes and the selection are recorded as metadata objects before Refresh, because
    ''' the tree nodes themselves do not survive a rebuild. Each is then found again by search, with
    ''' the selected one searched last so that the selection ends on it.
    ''' </summary>
    Private Sub ClearCache()
        Try
            Dim exp As New List(Of AnsiMetaDataObject)
            Me.GetExpandedNodes(exp, DataSourceTreeView.Nodes)
            Dim selected As AnsiMetaDataObject = Nothing, seltn As TreeNode
            seltn = DataSourceTreeView.SelectedNode
            If Not seltn Is Nothing Then
                selected = TryCast(seltn.Tag, AnsiMetaDataObject)
            End If
            _metaData.Refresh()
            DataSourceTreeView.BeginUpdate()
            Me.ExpandedExpandedNodes(exp)
            If Not selected Is Nothing Then
                Me.expandingSearch(DataSourceTreeView.Nodes, selected)
            End If
        Catch ex As Exception
            connectionFailPrompt(ex)
        Finally
            DataSourceTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Pre-order walk, so parents are listed before their children and are expanded first when the
    ''' list is replayed. The root is not recorded, but expandingSearch always descends through it.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal exp As List(Of AnsiMetaDataObject), ByVal tnc As TreeNodeCollection)
        For Each tn As TreeNode In tnc
            If TypeOf tn.Tag Is AnsiMetaDataObject AndAlso tn.IsExpanded Then
                exp.Add(CType(tn.Tag, AnsiMetaDataObject))
            End If
            If tn.Nodes.Count > 0 Then
                GetExpandedNodes(exp, tn.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each entry starts a new search from the top, so the cost grows with both the number of
    ''' expanded nodes and the tree depth.
    ''' </summary>
    Private Sub ExpandedExpandedNodes(ByVal exp As List(Of AnsiMetaDataObject))
        Dim ams As AnsiMetaDataObject, stn As TreeNode
        For Each ams In exp
            stn = Me.expandingSearch(DataSourceTreeView.Nodes, ams)
            If Not stn Is Nothing Then
                stn.Expand()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Opens an editor on an empty command against the data source; errors are only logged.
    ''' </summary>
    Private Sub NewSqlCommandOnConnection(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim ds As New DataSourceTextCommand(_metaData.DataSource)
            EditorFormFactory.OpenDefaultEditor(ds)
        Catch ex As Exception
            TraceLog.Log(ex)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' The command text is a SELECT built from the selected node, and its description is derived
    ''' from that text.
    ''' </summary>
    Private Sub NewSqlCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dstc As New DataSourceTextCommand(_metaData.DataSource)
            Dim sd As SqlDialect = _metaData.DataSource.LanguageFactory()
            Dim aoselect As AnsiMetaDataObject = CType(DataSourceTreeView.SelectedNode.Tag, AnsiMetaDataObject)
            dstc.CommandText = BuildSelectAllStatement(aoselect).ToString
            dstc.Description = DataSourceCommandBase.DefaultDescription(dstc.CommandText)
            EditorFormFactory.OpenDefaultEditor(dstc)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The snapshot is executed and persisted before its explorer opens. Any failure in that stage
    ''' is logged and returns early, so no explorer opens for a snapshot that was not saved. The
    ''' explorer is parented to the main MDI window, not to this form's MDI parent.
    ''' </summary>
    Private Sub NewSnapshotCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dssc As DataSourceSnapshotCommand = Nothing
        Try
            Dim aoselect As AnsiMetaDataObject = CType(DataSourceTreeView.SelectedNode.Tag, AnsiMetaDataObject)
            dssc = New DataSourceSnapshotCommand(_metaData.DataSource, aoselect)
            dssc.Description = dssc.DefaultDescription()
            dssc.Execute()
            dssc.Persist()
        Catch ex As Exception
            TraceLog.Log(ex)
            Exit Sub
        End Try
        Try
            Dim rtes As New RuleTreeExplorerSplineForm(Repository.DefaultRepository, dssc.CreateHandle)
            rtes.MdiParent = ApplicationInfo.MainMDIWindow
            rtes.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The FROM clause gets a clone truncated at the Column level. For a column node the select
    ''' list holds just that column; for any other node it holds the dialect's all-columns clause.
    ''' </summary>
    Private Function BuildSelectAllStatement(ByVal amd As AnsiMetaDataObject) As SelectSqlStatement
        Dim ao As AnsiMetaDataObject = amd.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
        Dim sss As New SelectSqlStatement(_metaData.DataSource)
        sss.From.Add(New SqlMetaDataExpression(ao))
        If amd.ObjectType = AnsiMetaDataObject.Level.Column Then
            sss.SelectClause.Add(New SqlMetaDataExpression(amd))
        Else
            sss.SelectClause.Add(New SqlTextExpression(sss.Dialect.AllColumnsClause))
        End If
        Return sss
    End Function

    ''' <summary>
    ''' Only opens the form. QuickLOV_Click opens the same form and also executes it.
    ''' </summary>
    Private Sub QuickAggregate_Click(ByVal sender As Object, ByVal e As EventArgs)
        QuickAggregate()
    End Sub

    ''' <summary>
    ''' If QuickAggregate returns Nothing, the call to Execute throws, and the exception is logged.
    ''' </summary>
    Private Sub QuickLOV_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            QuickAggregate.Execute()
        Catch ex As Exception
            TraceLog.Log(ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Hosts a list-of-values control for an aggregate over the selected node. The host form is
    ''' registered with EditorFormFactory under the aggregate's Identifier. Returns the control, or
    ''' Nothing after logging a failure.
    ''' </summary>
    Private Function QuickAggregate() As LOVUserControl
        Try
            Dim aoselect As AnsiMetaDataObject = CType(DataSourceTreeView.SelectedNode.Tag, AnsiMetaDataObject)
            Dim dssc As DataSourceAggregate = New DataSourceAggregate(_metaData.DataSource, aoselect)
            Dim lf As LOVUserControl = New LOVUserControl(dssc.Repository, dssc)
            Dim laf As New UserControlHostForm(Nothing, lf)
            EditorFormFactory.ManageEditorForm(dssc.Identifier, laf)
            laf.MdiParent = ParentForm
            laf.Show()
            Return lf
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    Private Sub QuickPattern_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            QuickPattern.Execute()
        Catch ex As Exception
            TraceLog.Log(ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as QuickAggregate, except that the first grouping is replaced with a pattern
    ''' expression over the selected object. Unlike QuickAggregate, it builds on _ds and the default
    ''' repository.
    ''' </summary>
    Private Function QuickPattern() As LOVUserControl
        Try
            Dim aoselect As AnsiMetaDataObject = CType(DataSourceTreeView.SelectedNode.Tag, AnsiMetaDataObject)
            Dim dssc As DataSourceAggregate = New DataSourceAggregate(_ds, aoselect)
            dssc.Groupings(0) = New AsciiPatternSqlExpression(New SqlMetaDataExpression(aoselect))
            dssc.Description = aoselect.ToString & " Patterns"
            Dim lf As LOVUserControl = New LOVUserControl(Repository.DefaultRepository, dssc)
            Dim laf As New UserControlHostForm(Nothing, lf)
            EditorFormFactory.ManageEditorForm(dssc.Identifier, laf)
            laf.MdiParent = ParentForm
            laf.Show()
            Return lf
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only object-level nodes open the wizard, which gets that object's child metadata. All
    ''' failures are swallowed without logging.
    ''' </summary>
    Private Sub QuickProfileWizzard_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim aoobj As AnsiMetaDataObject, ds As DataSource
            aoobj = CType(DataSourceTreeView.SelectedNode.Tag, AnsiMetaDataObject)
            If aoobj.ObjectType = AnsiMetaDataObject.Level.Object Then
                ds = Me._metaData.DataSource
                Dim dsp As DataSourceProfileWizardForm = New DataSourceProfileWizardForm(ds.Repository, ds, ds.MetaData().MetaData(aoobj))
                dsp.MdiParent = Me.MdiParent
                dsp.Show()
            End If
        Catch ex As Exception
            'not going to handle null exmaple of this is filtered context menu
        End Try
    End Sub

    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements IVisualPropertyMemento.StateChanging

    ''' <summary>
    ''' The memento is keyed by "SCHEMA\" plus the data source identifier, so it needs _metaData to
    ''' be set by Load first.
    ''' </summary>
    Public Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            Return New ControlVisualPropertyMemento(Me, "SCHEMA\" & Me._metaData.DataSource.Identifier)
        End Get
        Set(ByVal Value As SetMemento)
            ' Only a ControlVisualPropertyMemento is applied; any other value fails the cast and
            ' is ignored.
            Try
                CType(Value, ControlVisualPropertyMemento).SetState(Me)
            Catch
                'I hope I did not get an object that cannot work on my control
            End Try
        End Set
    End Property
End Class
