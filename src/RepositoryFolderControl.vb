' A WinForms user control that lists the handles in a repository folder and lets the user open,
' run, rename, delete, reorder, copy and export the objects they point to. The folder is either a
' fixed one or one rebuilt on demand by a folder generator. Loading or assigning a folder runs
' populateForm, which fetches attributes for every handle, applies a generator's default sort to
' the folder and rebuilds the list's columns and rows. Edits change _f.Items and then go through
' SaveChangesReloadRedraw, which saves non-generator folders and reloads them before redrawing.
' Repository changes to handles in the folder are merged into one refresh on the next
' Application.Idle, and the chosen display columns are saved and restored through the
' IVisualPropertyMemento state.
Imports System.Windows.Forms
Imports Replay.SearchTermFactory
Imports System.IO

Public Class RepositoryFolderControl
    Implements IVisualPropertyMemento

    ''' <summary>
    ''' The folder being shown; each list row's Tag is one of its handles, and rows are drawn in the
    ''' order of its Items, which several handlers rely on when they apply SelectedIndices directly
    ''' to _f.Items.
    ''' </summary>
    Private _f As RepositoryFolder
    ''' <summary>
    ''' Set only when the folder comes from a generator. When set, RefreshFolder regenerates instead
    ''' of reloading, SaveChangesReloadRedraw skips saving, sorting is enabled, and ExecuteFolder,
    ''' newFolder and newAnnotation do nothing.
    ''' </summary>
    Private _gen As IRepositoryFolderGenerator

#Region " Constructor "

    ''' <summary>
    ''' Only builds the child controls; nothing is drawn until Load runs, and _f stays Nothing
    ''' unless a folder is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Shows the folder with toolbar, status bar and properties panel hidden and edits switched
    ''' off.
    ''' </summary>
    Public Sub New(ByVal doc As RepositoryFolder)
        Me.New(doc, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Stores the folder and sets the visibility and edit flags only. The list is filled later by
    ''' the Load handler, so FixedDisplayColumns or a generator assigned before Load still affect
    ''' the first draw.
    ''' </summary>
    Public Sub New(ByVal doc As RepositoryFolder, ByVal toolbarVisible As Boolean, ByVal statusBarVisible As Boolean, ByVal allowEdits As Boolean, _
                    ByVal propertiesVisible As Boolean)
        Me.New()
        Me._f = doc
        Me.ToolBarVisible = toolbarVisible
        Me.StatusBarVisible = statusBarVisible
        Me.AllowEdits = allowEdits
        Me.PropertiesPanelVisible = propertiesVisible
    End Sub

    ''' <summary>
    ''' Generates the folder once here and then keeps the generator, so later refreshes regenerate
    ''' instead of reloading. _gen is set after the chained constructor returns, but it still counts
    ''' for the first draw because population waits for Load.
    ''' </summary>
    Public Sub New(ByVal gen As IRepositoryFolderGenerator, ByVal toolbarVisible As Boolean, ByVal statusBarVisible As Boolean, ByVal allowEdits As Boolean, _
                    ByVal propertiesVisible As Boolean)
        Me.New(gen.Generate, toolbarVisible, statusBarVisible, allowEdits, propertiesVisible)
        Me._gen = gen
    End Sub

    ''' <summary>
    ''' Unsubscribes from the repository change event so a disposed control is no longer refreshed
    ''' by it; any failure here, such as _f being Nothing, is swallowed.
    ''' </summary>
    Private Sub RepositoryFolderControl_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        Try
            RemoveHandler _f.Repository.ObjectChanged, AddressOf RepositoryHasChangedSomethingWeMightBeInterestedIn
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors while setting up are ignored, so a folder that cannot be drawn leaves an empty
    ''' control rather than failing the host form.
    ''' </summary>
    Private Sub RepositoryFolderControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Me.FolderListView.Dock = DockStyle.Fill
            ' now the toolstrip
            ToolStripHelper.ManageExpandingToolStripItem(DescToolStripThing)
            Me.populateForm()
            ' Add the handler after populating the form
            If _f IsNot Nothing AndAlso _f.Repository IsNot Nothing Then
                AddHandler _f.Repository.ObjectChanged, AddressOf RepositoryHasChangedSomethingWeMightBeInterestedIn
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Assigning a folder drops any generator, so the folder is then treated as a plain saved
    ''' folder, and the list is redrawn at once.
    ''' </summary>
    Public Property Folder() As RepositoryFolder
        Get
            Return Me._f
        End Get
        Set(ByVal value As RepositoryFolder)
            _f = value
            _gen = Nothing
            Me.populateForm()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a generator regenerates the folder and redraws. Assigning Nothing only clears the
    ''' generator and leaves the current folder and rows as they are.
    ''' </summary>
    Public Property FolderGenerator() As IRepositoryFolderGenerator
        Get
            Return Me._gen
        End Get
        Set(ByVal value As IRepositoryFolderGenerator)
            _gen = value
            If value IsNot Nothing Then
                _f = FolderGenerator.Generate
                Me.populateForm()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Attaches the default column-click sort for generator folders, and only once. A Static local
    ''' in an instance method keeps its value per control instance, so repeated populates do not
    ''' stack handlers.
    ''' </summary>
    Private Sub populateSort()
        If _gen IsNot Nothing Then
            Static handlerAdded As Boolean
            If Not handlerAdded Then ListViewHelper.AddDefaultSortHandler(FolderListView)
            handlerAdded = True
        End If
    End Sub

    ''' <summary>
    ''' do my best to follow a repository in this instance
    ''' </summary>
    Private Function Repository() As Repository
        ' Returns the folder's repository, otherwise the generator's, otherwise the default
        ' repository. This lets the comparison, encryption and key-use forms get a repository even
        ' when _f is Nothing.
        If _f IsNot Nothing AndAlso _f.Repository IsNot Nothing Then
            Return _f.Repository
        ElseIf _gen IsNot Nothing AndAlso _gen.Repository IsNot Nothing Then
            Return _gen.Repository
        Else
            Return Replay.Repository.DefaultRepository
        End If
    End Function

#Region " Populate Form "

    ''' <summary>
    ''' populateList must run before anything that reads ObjectProps, because it refreshes that
    ''' cache; LookupClassType later reads it when menus and drops are handled.
    ''' </summary>
    Private Sub populateForm()
        Me.populateName()
        Me.populateList()
        Me.populateSort()
    End Sub

    Private Sub populateName()
        Me.DescToolStripThing.Object = Me.Folder
    End Sub

    ''' <summary>
    ''' Shows the folder's own item count, not the number of rows drawn, so rows skipped by a
    ''' failure in redrawList are still counted.
    ''' </summary>
    Private Sub populateItemCount(ByVal count As Integer)
        Me.ControlStatusBar.Text = count.ToString & " Items"
    End Sub

#Region " Populate List "

    ''' <summary>
    ''' Refetches attributes, and applies a generator's default sort to _f.Items, before drawing.
    ''' The parameterless redrawList reuses the cached attributes instead and suits a change of
    ''' columns only.
    ''' </summary>
    Public Sub populateList()
        Me.redrawList(RefreshObjectProps)
    End Sub

    Public Sub redrawList()
        redrawList(Me.ObjectProps)
    End Sub

    ''' <summary>
    ''' Rebuilds every column and row from scratch between BeginUpdate and EndUpdate, then
    ''' re-selects rows whose handles were selected before the clear.
    ''' </summary>
    Public Sub redrawList(ByVal props As Repository.RepositoryObjectAttributesSet)
        ' Captured before Clear, which drops the selection. The collection holds clones, so
        ' re-selection depends on how IndexOf matches a fresh handle against a clone.
        Dim selected As RepositoryObjectHandleCollection = Me.SelectedObjectHandles
        With Me.FolderListView
            Dim typeKey As String = SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Type)
            Try
                .BeginUpdate()
                .Clear()
                .Columns.Clear()
                Dim itemCount As Integer
                If Not Me._f Is Nothing Then itemCount = Me._f.Items.Count
                Me.populateItemCount(itemCount)
                ' Columns
                Dim dispCols As RepositoryFolderDisplayColumnCollection = Me.getDisplayColumns
                ' When a Description column is shown, it is filled from the handle's own
                ' Description, the link text in this folder, rather than from the object's
                ' attribute. IndexOf gives -1 when the column is absent, which matches no column.
                Dim descItemAt As Integer = dispCols.IndexOf(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Description))
                For Each item As RepositoryFolderDisplayColumn In dispCols
                    ' Column order follows the display collection; the first column's value
                    ' becomes the row Text and the rest become subitems in the same order.
                    .Columns.Add(item.Text, -1, HorizontalAlignment.Left)
                Next
                ' Items
                Dim i As Integer
                ' Reused for each cell; every branch below assigns it before use.
                Dim sval As String
                If itemCount <> 0 Then
                    For Each rhp As RepositoryObjectHandle In Me._f.Items
                        ' Each row has its own Try, so a handle whose values cannot be read is
                        ' left out while the other rows still draw.
                        Try
                            Dim newLvi As New ListViewItem
                            newLvi.Tag = rhp
                            ' The image is chosen from the object's type attribute; an unknown
                            ' type maps to image 0, as GetImageIndexForTypeDescription shows.
                            newLvi.ImageIndex = GetImageIndexForTypeDescription(props.KeyValue(rhp.Identifier, typeKey))
                            For i = 0 To dispCols.Count - 1
                                If i = descItemAt Then
                                    sval = rhp.Description
                                Else
                                    ' Every other column uses its Text as the attribute key looked
                                    ' up for this handle's identifier.
                                    sval = props.KeyValue(rhp.Identifier, dispCols.Item(i).Text)
                                End If
                                ' replace embedded line feed chars to protect view
                                sval = StringHelper.ReplaceNonPrintingChars(sval, 100)
                                If i = 0 Then
                                    newLvi.Text = sval
                                Else
                                    newLvi.SubItems.Add(sval)
                                End If
                            Next
                            If selected.IndexOf(rhp) >= 0 Then newLvi.Selected = True
                            .Items.Add(newLvi)
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception
                TraceLog.Log(ex)
            Finally
                ' Placed in Finally so column widths are reset and the view leaves update mode
                ' even when building the rows failed.
                ListViewHelper.SetColumnWidths(FolderListView)
                .EndUpdate()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Chooses columns in priority order: columns fixed by whoever created the control, then
    ''' columns the user chose or a memento restored, then the generator's defaults if it offers at
    ''' least one, and finally the global default set.
    ''' </summary>
    Private Function getDisplayColumns() As RepositoryFolderDisplayColumnCollection
        If Not FixedDisplayColumns Is Nothing Then Return FixedDisplayColumns
        If Not Me.MementoColumns Is Nothing Then Return Me.MementoColumns
        If Not Me._gen Is Nothing Then
            Dim dispCols As RepositoryFolderDisplayColumnCollection = _gen.DefaultDisplayColumns
            If dispCols.Count > 0 Then Return dispCols
        End If
        Return RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
    End Function

    ''' <summary>
    ''' Set by creators that want fixed columns, such as the references view opened from
    ''' DeleteUnderlyingRepositoryObjectHandler. When it is set, the user's column choice is kept
    ''' but not used for drawing.
    ''' </summary>
    Public FixedDisplayColumns As RepositoryFolderDisplayColumnCollection

    ''' <summary>
    ''' Attribute cache for the folder's handles, filled by RefreshObjectProps. The parameterless
    ''' redrawList and LookupClassType both read it, so it reflects the state at the last
    ''' populateList.
    ''' </summary>
    Private ObjectProps As Repository.RepositoryObjectAttributesSet

    ''' <summary>
    ''' Loads attributes for all handles in one repository call. For a generator with a default
    ''' sort, it also reorders _f.Items so the collection itself carries the order seen on screen.
    ''' </summary>
    Private Function RefreshObjectProps() As Repository.RepositoryObjectAttributesSet
        Try
            ' make sure objects are renamed according to the value in this folder
            ' when this folder is displayed...
            Me.ObjectProps = If(_f Is Nothing, New Repository.RepositoryObjectAttributesSet, Me.Repository.GetDataObjectAttributesSet(_f.Items))
            ' if there is a default sort, sort the underlying collection to expose this ordering to anyone correctly
            ' accessing the data collection.
            If _gen IsNot Nothing AndAlso _gen.DefaultSort IsNot Nothing AndAlso _gen.DefaultSort.Count > 0 Then
                ' Only the first sort column decides the order.
                Dim computeSortOrder As RepositoryFolderDisplayColumnSortOrder = _gen.DefaultSort.Item(0)
                ' vals and handles are parallel arrays filled in folder order.
                Dim vals(_f.Items.Count - 1) As String
                Dim [handles](_f.Items.Count - 1) As RepositoryObjectHandle
                For i As Integer = 0 To _f.Items.Count - 1
                    Dim h As RepositoryObjectHandle = _f.Items.Item(i)
                    Dim v As String = ObjectProps.KeyValue(h.Identifier, computeSortOrder.Text)
                    If v = "" Then v = " " 'Need to put in a space, sorting does not like empty string.
                    [handles](i) = _f.Items.Item(i)
                    vals(i) = v
                Next
                ' Array.Sort with a keys array reorders handles to match vals. For values "b", "a"
                ' and "c", the handles come out in the order a, b, c.
                Array.Sort(vals, [handles])
                ' Only handles is reversed, because vals is not read again; the example above
                ' becomes c, b, a.
                If Not computeSortOrder.Ascending Then Array.Reverse([handles])
                ' The folder collection is emptied and refilled from the sorted array, so its
                ' identity is kept while its order changes.
                _f.Items.Clear()
                For Each h As RepositoryObjectHandle In [handles]
                    _f.Items.Add(h)
                Next
            End If
        Catch ex As Exception
            ' Any failure, including having no folder while a sort is set, leaves an empty
            ' attribute set, so later drawing and type lookups still have a set to read.
            ObjectProps = New Repository.RepositoryObjectAttributesSet
        End Try
        Return ObjectProps
    End Function

#End Region

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised each time the list selection changes; the folder, not the control, is passed as the
    ''' sender argument.
    ''' </summary>
    Public Event WorkbookSelectedItemsChanged(ByVal sender As Object)

    Private Sub FolderListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderListView.SelectedIndexChanged
        Try
            RaiseEvent WorkbookSelectedItemsChanged(_f)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the context menu for the current selection when a mouse button is released; only the
    ''' right button does this, and only when something is selected.
    ''' </summary>
    Private Sub FolderListView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FolderListView.MouseUp
        Try
            Dim selectedHandles As RepositoryObjectHandleCollection = Me.SelectedObjectHandles
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso selectedHandles.Count > 0 Then
                Dim cm As ContextMenu = Me.setupContextMenu(selectedHandles)
                ' The menu is placed at the mouse position, given relative to the list view.
                cm.Show(CType(sender, ListView), New Point(e.X, e.Y))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the menu in groups separated by lines. i0count holds the item count just after the
    ''' last separator, so a new separator is added only when the group before it contributed items.
    ''' </summary>
    Private Function setupContextMenu(ByVal rhc As RepositoryObjectHandleCollection) As ContextMenu
        Dim cm As New ContextMenu
        Dim deleteItem As MenuItem
        With cm.MenuItems
            Dim allowed As Generic.List(Of MenuActions) = GetAllowedMenuActions(rhc)
            Dim renameItem As MenuItem
            Dim i0count As Integer = .Count
            If allowed.Contains(MenuActions.Edit) Then
                .Add("&Edit...", New EventHandler(AddressOf Me.EditMenuItem_Click))
            End If
            If allowed.Contains(MenuActions.BrowseSchema) Then
                .Add("&Browse Schema...", New EventHandler(AddressOf Me.BrowserSchemaMenuItem_Click))
            End If
            If allowed.Contains(MenuActions.Execute) Then
                .Add("E&xecute...", New EventHandler(AddressOf Me.ExecuteObject_Click))
            End If
            If allowed.Contains(MenuActions.Map) Then
                .Add("M&ap and Execute...", New EventHandler(AddressOf Me.MapObject_Click))
            End If
            If .Count > i0count Then
                .Add("-")
                i0count = .Count
            End If
            ' Rename and Delete are submenus, and the Rename submenu is added only when at least
            ' one rename action is allowed.
            renameItem = New MenuItem("&Rename")
            If allowed.Contains(MenuActions.Rename) Then
                renameItem.MenuItems.Add("&Rename", New EventHandler(AddressOf RenameUnderlyingRepositoryObjectHandler))
            End If
            If allowed.Contains(MenuActions.RenameLink) Then
                renameItem.MenuItems.Add("Rename &Link", New EventHandler(AddressOf RenameObjectLinkHandler))
            End If
            If allowed.Contains(MenuActions.RefreshLinkName) Then
                renameItem.MenuItems.Add("Refresh Link Name", New EventHandler(AddressOf RenameObjectLinkWithCurrentHandler))
            End If
            If renameItem.MenuItems.Count > 0 Then
                .Add(renameItem)
            End If
            ' Delete always gets the two entries below, so its group always adds items and a
            ' separator always follows it; this is what makes the removal at the end always take
            ' away a separator.
            deleteItem = New MenuItem("&Delete")
            deleteItem.MenuItems.Add("Delete &Link", New EventHandler(AddressOf DeleteSelectedItemsHandler))
            ' The label changes when Browse Schema is allowed, which happens only when every
            ' selected item is a DataSource.
            deleteItem.MenuItems.Add(If(allowed.Contains(MenuActions.BrowseSchema), "&Delete Connection Details", "&Delete Underlying Object"), New EventHandler(AddressOf DeleteUnderlyingRepositoryObjectHandler))
            If allowed.Contains(MenuActions.PurgeDeleted) Then
                deleteItem.MenuItems.Add("&Cleanup Deleted Items", New EventHandler(AddressOf DeleteDeadLinkHandler))
            End If
            If deleteItem.MenuItems.Count > 0 Then
                .Add(deleteItem)
            End If
            If .Count > i0count Then
                .Add("-")
                i0count = .Count
            End If
            If allowed.Contains(MenuActions.Properties) Then
                .Add("&Properties...", New EventHandler(AddressOf Me.PropertiesMenuItem_Click))
            End If
            If allowed.Contains(MenuActions.Encryption) Then
                .Add("Encryption...", New EventHandler(AddressOf Me.EncryptionMenuItem_Click))
            End If
            If allowed.Contains(MenuActions.History) Then
                .Add("Show &History...", New EventHandler(AddressOf Me.ShowKinMenuItem_Click))
            End If
            If .Count > i0count Then
                .Add("-")
                i0count = .Count
            End If
            If allowed.Contains(MenuActions.Chart) Then
                .Add("&Chart...", New EventHandler(AddressOf Me.ChartObject_Click))
            End If
            If allowed.Contains(MenuActions.Comparison) Then
                .Add("C&ompare...", New EventHandler(AddressOf Me.ShowComparison_Click))
            End If
            If allowed.Contains(MenuActions.Merge) Then
                .Add("&Merge...", New EventHandler(AddressOf Me.DoMerge_Click))
            End If
            If allowed.Contains(MenuActions.BuildRuleTreeModel) Then
                .Add("&Segment...", New EventHandler(AddressOf Me.BuildRule_Click))
            End If
            If .Count > i0count Then
                .Add("-")
                i0count = .Count
            End If
            If allowed.Contains(MenuActions.Export) Then
                .Add("Ex&port...", New EventHandler(AddressOf Me.Export_Click))
            End If
            If .Count > i0count Then
                .Add("-")
                i0count = .Count
            End If
            If allowed.Contains(MenuActions.ShowKeyUse) Then
                .Add("Show &Use...", New EventHandler(AddressOf Me.ShowKeyUseMenuItem_Click))
            End If
            ' When no group added items after the last separator, i0count equals the count and the
            ' last item, at i0count - 1, is that separator; removing it keeps the menu from ending
            ' in a line.
            If i0count = .Count Then
                .RemoveAt(i0count - 1)
            End If
        End With
        Return cm
    End Function

    ''' <summary>
    ''' One value per context-menu action. GetAllowedMenuActions works with a list of single values,
    ''' never with combined bits.
    ''' </summary>
    <Flags()> Private Enum MenuActions
        Edit
        BrowseSchema
        Execute
        Rename
        RenameLink
        RefreshLinkName
        Properties
        Encryption
        History
        Comparison
        Merge
        Map
        Export
        Chart
        ShowKeyUse
        BuildRuleTreeModel
        PurgeDeleted
    End Enum

    ''' <summary>
    ''' Starts from every action and removes each one that any selected item cannot support, so the
    ''' result is what all selected items allow together. For a DatasetComparison plus a DataSource,
    ''' Execute, Comparison, Chart, Merge and BuildRuleTreeModel are removed for the first, History
    ''' and Map for the second, and BrowseSchema because the first is not a DataSource.
    ''' </summary>
    Private Function GetAllowedMenuActions(ByVal rhc As RepositoryObjectHandleCollection) As Generic.List(Of MenuActions)
        Static typekey As String = SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Type)
        Dim al As Generic.List(Of MenuActions) = New Generic.List(Of MenuActions)
        ' Enum.GetValues yields each member once, so one List.Remove drops an action entirely, and
        ' removing an action that is already gone just returns False.
        al.AddRange(CType(System.Enum.GetValues(GetType(MenuActions)), MenuActions()))
        ' mask out any actions that cannot be performed on these various types of object
        Dim includePurge As Boolean
        For Each rho As RepositoryObjectHandle In rhc
            ' The type comes from the cached attributes, so it reflects the folder as of the last
            ' populateList.
            Dim t As Type = Me.LookupClassType(rho)
            ' A handle whose type attribute matches no entry in the lookup table counts as a dead
            ' link that the purge action may remove.
            If t Is Nothing Then includePurge = True
            If t Is GetType(DatasetComparison) Then
                al.Remove(MenuActions.Execute)
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.Merge)
                al.Remove(MenuActions.BuildRuleTreeModel)
            ElseIf t Is GetType(DatasetComparisonResultSetRepositoryObject) Then
                al.Remove(MenuActions.Execute)
            ElseIf t Is GetType(DatasetChartRepositoryObject) Then
                al.Remove(MenuActions.Execute)
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Merge)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.BuildRuleTreeModel)
            ElseIf t Is GetType(DataSource) Then
                al.Remove(MenuActions.Execute)
                al.Remove(MenuActions.History)
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Merge)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.Map)
                al.Remove(MenuActions.BuildRuleTreeModel)
            ElseIf t Is GetType(RepositoryPassphraseChallenge) Then
                al.Remove(MenuActions.Execute)
                al.Remove(MenuActions.Edit)
                al.Remove(MenuActions.Encryption)
                al.Remove(MenuActions.History)
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Merge)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.Map)
                al.Remove(MenuActions.BuildRuleTreeModel)
            ElseIf t Is GetType(RepositoryFolder) Then
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Merge)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.BuildRuleTreeModel)
            ElseIf t Is GetType(RuleTreeDiscoveryModelRepositoryObject) Then
                al.Remove(MenuActions.BuildRuleTreeModel)
                al.Remove(MenuActions.Chart)
                al.Remove(MenuActions.Comparison)
                al.Remove(MenuActions.Merge)
            End If
            ' Remove Show Key only if not challenge
            If t IsNot GetType(RepositoryPassphraseChallenge) Then
                ' After the loop, ShowKeyUse is left only when every selected item is a
                ' RepositoryPassphraseChallenge.
                al.Remove(MenuActions.ShowKeyUse)
            End If
            ' Remove Browse Schema only if not data source
            If t IsNot GetType(DataSource) Then
                ' After the loop, BrowseSchema is left only when every selected item is a
                ' DataSource.
                al.Remove(MenuActions.BrowseSchema)
            End If
        Next
        ' only offer rename on single item selections
        If rhc.Count > 1 Then
            ' can't rename more than one object at a time
            al.Remove(MenuActions.Rename)
            ' Refresh Link Name stays available here because its handler loops over all selected
            ' rows.
            al.Remove(MenuActions.RenameLink)
            al.Remove(MenuActions.BuildRuleTreeModel)
        End If
        ' only offer to delete not found links if at least one unknown
        If Not includePurge Then
            al.Remove(MenuActions.PurgeDeleted)
        End If
        Return al
    End Function

    Private Sub ExecuteObject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.ExecuteSelectedObjects(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MapObject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.ExecuteSelectedObjects(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes clones of the selected handles, so later redraws of this list do not affect the form,
    ''' and gives the form the same MDI parent as this control's host form.
    ''' </summary>
    Private Sub ExecuteSelectedObjects(ByVal executeAtOnce As Boolean)
        Try
            ' executeAtOnce is True from Execute and False from Map and Execute.
            Dim form As New RepositoryObjectMappingForm(_f.Repository, Me.CloneSelectedHandles, executeAtOnce)
            form.MdiParent = ParentForm.MdiParent
            form.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole folder, but only for a plain folder; for a generator folder the toolbar
    ''' execute buttons do nothing.
    ''' </summary>
    Private Sub ExecuteFolder(ByVal executeAtOnce As Boolean)
        Try
            If FolderGenerator Is Nothing Then
                ' Built from the folder itself rather than from the selection.
                Dim rhc As New RepositoryObjectHandleCollection(_f)
                Dim form As New RepositoryObjectMappingForm(_f.Repository, rhc, executeAtOnce)
                form.MdiParent = ParentForm.MdiParent
                form.Show()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ChartObject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim form As New DatasetChartForm(_f.Repository, CloneSelectedHandles)
            form.MdiParent = ParentForm.MdiParent
            form.Show()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BuildRule_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Uses only the first selected handle. The Segment action is withdrawn for selections
            ' of more than one item.
            Dim form As New RuleTreeExplorerSplineForm(_f.Repository, Me.CloneSelectedHandles.Item(0))
            form.MdiParent = ApplicationInfo.MainMDIWindow
            form.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the default editor for every selected row. The inner Try logs and skips an object that
    ''' cannot be loaded, so the remaining ones still open.
    ''' </summary>
    Private Sub EditMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            For Each lvi As ListViewItem In Me.FolderListView.SelectedItems
                Dim rho As RepositoryObjectHandle = Nothing
                Try
                    rho = CType(lvi.Tag, RepositoryObjectHandle)
                    Dim Repository As RepositoryObject = _f.Repository.GetObject(rho.Identifier)
                    EditorFormFactory.OpenDefaultEditor(Repository)
                Catch ex As Exception
                    If rho IsNot Nothing Then TraceLog.Log(TraceLog.TraceEntry.Failure, TraceLog.TraceDetailLevel.Trace, "Unable to open viewer for type " & rho.Identifier)
                    TraceLog.Log(ex)
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FolderListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderListView.DoubleClick
        Dim rho As RepositoryObjectHandle = Nothing
        Try
            ' Opens the row under the pointer rather than the selection. Any failure is logged
            ' here, including one rethrown by launchAppropriateEditor after it has shown its
            ' message box.
            Dim lvi As ListViewItem = ListViewHelper.GetItemUnderMouse(CType(sender, ListView))
            rho = CType(lvi.Tag, RepositoryObjectHandle)
            Me.launchAppropriateEditor(rho)
        Catch ex As Exception
            If rho IsNot Nothing Then TraceLog.Log(TraceLog.TraceEntry.Failure, TraceLog.TraceDetailLevel.Trace, "Unable to open viewer for type " & rho.Identifier)
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub BrowserSchemaMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.defaultEnterAction()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the Enter key and the Browse Schema menu item. It stops at the first object that
    ''' fails, because launchAppropriateEditor rethrows and both callers swallow the error.
    ''' </summary>
    Private Sub defaultEnterAction()
        For Each lvi As ListViewItem In FolderListView.SelectedItems
            Dim rep As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
            Me.launchAppropriateEditor(rep)
        Next
    End Sub

    ''' <summary>
    ''' Loads the object and shows a message box if decryption fails, the passphrase prompt is
    ''' cancelled, or the load fails for another reason, then rethrows so the caller stops.
    ''' DataSources open in the schema browser and every other object in its default editor.
    ''' </summary>
    Private Sub launchAppropriateEditor(ByVal h As RepositoryObjectHandle)
        ' Open other editors if not a datasource
        Dim obj As RepositoryObject = Nothing
        Try
            obj = _f.Repository.GetObject(h.Identifier)
        Catch ex As InvalidPasswordException
            MessageBoxes.CouldNotDecryptObject()
            Throw ex
        Catch ex As PasswordChallengeCancelledException
            MessageBoxes.PassphraseCanceled()
            Throw ex
        Catch ex As Exception
            ' obj is always Nothing at this point, because the only statement in the Try is the
            ' call that would have assigned it.
            If obj Is Nothing Then MessageBoxes.CantOpenObject()
            Throw ex
        End Try
        If TypeOf obj Is DataSource Then
            Dim ds As DataSource = CType(obj, DataSource)
            EditorFormFactory.OpenDataSourceBrowser(ds)
        Else
            EditorFormFactory.OpenDefaultEditor(obj)
        End If
    End Sub

    Private Sub ShowComparison_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim hlist As RepositoryObjectHandleCollection = Me.CloneSelectedHandles
            Dim form As New ComparisonWizardForm(Me.Repository, hlist)
            form.MdiParent = ParentForm.MdiParent
            form.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DoMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The merge control receives the loaded objects for the selection, not the handles
            ' themselves.
            Dim newForm As New UserControlHostForm("Merge...", New DatasetMergeUserControl(_f.Repository, _f.Repository.GetObjects(Me.CloneSelectedHandles)))
            newForm.MdiParent = ParentForm.MdiParent
            newForm.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub PropertiesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            For Each handle As RepositoryObjectHandle In Me.CloneSelectedHandles
                ' Opens a separate properties form for each selected handle in turn.
                MainFormFactoryClass.ShowKinFormPropertiesForm(_f.Repository, handle)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EncryptionMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The encryption form takes the whole selection at once, so it can work on all the
            ' objects together.
            Dim form As New BulkEncryptionForm(Me.Repository, Me.CloneSelectedHandles)
            form.MdiParent = ParentForm.MdiParent
            form.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ShowKeyUseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' A single selected item shows the objects that use it through ShowSourceObjects,
            ' several open a search form over all of them, and an empty selection does nothing.
            If Me.SelectedObjectHandles.Count = 1 Then
                Dim sourceForm As Form = RepositoryObjectPasswordSearchForm.ShowSourceObjects(Me.SelectedObjectHandles.Item(0), Me.Repository, ApplicationInfo.MainMDIWindow)
            ElseIf Me.SelectedObjectHandles.Count > 1 Then
                Dim form As New RepositoryObjectPasswordSearchForm(Me.Repository, Me.SelectedObjectHandles)
                form.MdiParent = ParentForm.MdiParent
                form.Show()
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub ShowKinMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            For Each lvi As ListViewItem In FolderListView.SelectedItems
                ' Each row has its own Try, so a history form that fails to open is logged and the
                ' rest still open.
                Try
                    Dim rho As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
                    MainFormFactoryClass.ShowKinForm(_f.Repository, rho)
                Catch ex As Exception
                    TraceLog.Log(ex)
                End Try
            Next
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub NewSqlCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' open new sql form
            Dim lvi As ListViewItem = Me.FolderListView.SelectedItems.Item(0)
            ' Reads only the first selected row; TryCast gives Nothing when that object is not a
            ' DataSource.
            Dim ds As DataSource = TryCast(_f.Repository.GetObject(CType(lvi.Tag, RepositoryObjectHandle).Identifier), DataSource)
            Dim dso As New DataSourceTextCommand(ds)
            EditorFormFactory.OpenDefaultEditor(dso)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BrowseDataSource_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim lvi As ListViewItem = Me.FolderListView.SelectedItems.Item(0)
            ' CType throws when the first selected object is not a DataSource, and the error is
            ' swallowed.
            Dim ds As DataSource = CType(_f.Repository.GetObject(CType(lvi.Tag, RepositoryObjectHandle).Identifier), DataSource)
            EditorFormFactory.OpenDataSourceBrowser(ds)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns clones, so callers may change or keep the collection without touching the rows'
    ''' Tags; Nothing comes back only if building the clones fails.
    ''' </summary>
    Public Function SelectedObjectHandles() As RepositoryObjectHandleCollection
        Try
            Return Me.CloneSelectedHandles
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function CloneSelectedHandles() As RepositoryObjectHandleCollection
        Dim rhc As New RepositoryObjectHandleCollection
        For Each lvi As ListViewItem In FolderListView.SelectedItems
            Dim rho As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
            rhc.Add(CType(rho.Clone, RepositoryObjectHandle))
        Next
        Return rhc
    End Function

#Region " KeyDown "

    Private Sub FolderListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderListView.KeyDown
        Try
            ' Handled is set first and reset only in the final Else, so Delete, F5, Enter and
            ' every Ctrl combination, listed or not, are kept from the list view's own handling.
            e.Handled = True
            If e.KeyCode = Keys.Delete Then
                Me.deleteSelectedDocs()
            ElseIf e.KeyCode = Keys.F5 Then
                Me.RefreshFolder()
            ElseIf e.Control Then
                If e.KeyCode = Keys.A Then
                    ListViewHelper.SelectAllItems(FolderListView)
                ElseIf e.KeyCode = Keys.X Then
                    Me.ClipboardCut()
                ElseIf e.KeyCode = Keys.C Then
                    Me.ClipboardCopy()
                ElseIf e.KeyCode = Keys.V Then
                    Me.ClipboardPaste()
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                Me.defaultEnterAction()
            Else
                e.Handled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies clones to the clipboard before removing the links; with AllowEdits off the copy still
    ''' happens but nothing is removed.
    ''' </summary>
    Public Sub ClipboardCut()
        DragDropHelper.CopyCloneToClipboard(SelectedObjectHandles)
        Me.deleteSelectedDocs()
    End Sub
    Public Sub ClipboardCopy()
        DragDropHelper.CopyCloneToClipboard(SelectedObjectHandles)
    End Sub
    ''' <summary>
    ''' Pastes before the first selected row, or at the end of the list when nothing is selected.
    ''' </summary>
    Public Sub ClipboardPaste()
        PasteFromDataObject(Clipboard.GetDataObject)
    End Sub
    ''' <summary>
    ''' Read by deleteSelectedDocs, PasteFromDataObject and internal drag drops. Renames, new
    ''' folders and Delete Underlying Object do not check it.
    ''' </summary>
    Public Property AllowEdits() As Boolean
        Get
            Return Me._allowEdits
        End Get
        Set(ByVal value As Boolean)
            _allowEdits = value
        End Set
    End Property
    Private _allowEdits As Boolean
#End Region

#Region " DeleteObject "

    Private Sub DeleteSelectedItemsHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' only delete the handles from the folder
        Me.deleteSelectedDocs()
    End Sub

    ''' <summary>
    ''' Removes only the links from this folder; the objects themselves stay in the repository.
    ''' </summary>
    Private Sub deleteSelectedDocs()
        Try
            If Not _allowEdits Then Exit Sub
            ' gather content for repository
            Dim al As New ArrayList
            ' Rows are collected here and removed after the loop, because removing them while
            ' enumerating SelectedItems would change the collection being enumerated.
            For Each lvi As ListViewItem In Me.FolderListView.SelectedItems
                Dim rho As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
                al.Add(lvi)
                _f.Items.Remove(rho)
            Next
            For Each lvi As ListViewItem In al
                Me.FolderListView.Items.Remove(lvi)
            Next
            ' The rows removed above are redrawn anyway once the folder is saved and reloaded
            ' here; removing them first only gives immediate feedback.
            SaveChangesReloadRedraw()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the repository to delete the selected objects. When it returns handles, they are listed
    ''' in a separate window, status bar only and edits off, built by ReferencesFolderGenerator, and
    ''' this folder is only redrawn. Otherwise the selected links are removed here and the folder is
    ''' saved.
    ''' </summary>
    Private Sub DeleteUnderlyingRepositoryObjectHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim rhcSel As RepositoryObjectHandleCollection = SelectedObjectHandles()
            Dim rhcRem As RepositoryObjectHandleCollection = _f.Repository.Delete(rhcSel)
            If rhcRem.Count > 0 Then
                Dim missingReferences As New ReferencesFolderGenerator(_f.Repository, rhcRem)
                Dim rfg As New RepositoryFolderControl(missingReferences, False, True, False, False)
                ' Fixed columns make that window ignore memento columns and the global defaults.
                rfg.FixedDisplayColumns = missingReferences.DefaultDisplayColumns
                Dim uf As New UserControlHostForm("Other references", CType(rfg, UserControl))
                uf.MdiParent = ParentForm.ParentForm
                uf.Show()
                populateForm()
            Else
                For Each hnd As RepositoryObjectHandle In rhcSel
                    _f.Items.Remove(hnd) '_f is repositoryfolder
                Next
                SaveChangesReloadRedraw()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes from this folder only the selected handles whose type cannot be resolved, then saves
    ''' and redraws in Finally, even after an error.
    ''' </summary>
    Private Sub DeleteDeadLinkHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' gather content for repository
            Dim rhc As RepositoryObjectHandleCollection = SelectedObjectHandles()
            For Each rho As RepositoryObjectHandle In rhc
                ' only delete items that cannot be mapped to a type...
                If LookupClassType(rho) Is Nothing Then
                    _f.Items.Remove(rho)
                End If
            Next
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            ' might repeat the drawing if nothing changes, but better to have the drawing correct...
            SaveChangesReloadRedraw()
        End Try
    End Sub

    Private Sub PasteFromDataObject(ByVal dobj As IDataObject)
        ' The insert position is the lowest selected index, or the end of the list when nothing is
        ' selected; for selected rows 4 and 2 the paste goes in at 2. For an external drop this is
        ' the selection left by DragOver's SelectItemUnderMouse call.
        Dim minIndex As Integer = FolderListView.Items.Count
        For Each i As Integer In FolderListView.SelectedIndices
            If i < minIndex Then minIndex = i
        Next
        PasteFromDataObject(minIndex, dobj)
    End Sub

    ''' <summary>
    ''' Accepts only a RepositoryObjectHandleCollection and inserts all of it at index. Other
    ''' formats are ignored, and so is everything when AllowEdits is off.
    ''' </summary>
    Private Sub PasteFromDataObject(ByVal index As Integer, ByVal dobj As IDataObject)
        Try
            If Not _allowEdits Then Exit Sub
            ' gather content for repository
            If dobj.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
                Dim rhc As RepositoryObjectHandleCollection
                rhc = CType(dobj.GetData(GetType(RepositoryObjectHandleCollection)), RepositoryObjectHandleCollection)
                _f.Items.Insert(index, rhc)
                Me.SaveChangesReloadRedraw()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Generator folders are never saved, because their contents are rebuilt on each refresh. After
    ''' a save failure the user is told and the folder is still reloaded, so the list shows what is
    ''' actually stored.
    ''' </summary>
    Private Sub SaveChangesReloadRedraw()
        Try
            If Me.FolderGenerator Is Nothing Then ' Not a generator-driven folder
                _f.Persist()
            End If
            '_f.Repository.ObjectChanged should call this, but it seems more reliable to do this directly in this instance
            RefreshFolder()
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBox.Show("Unable to save changes to the folder." & Environment.NewLine & ex.Message, "Save Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RefreshFolder()
        End Try
    End Sub

#End Region

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' These visibility properties pass straight through to the child controls, so they can be set
    ''' before or after Load.
    ''' </summary>
    Public Property ToolBarVisible() As Boolean
        Get
            Return Me.ControlToolStrip.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.ControlToolStrip.Visible = value
        End Set
    End Property

    Public Property StatusBarVisible() As Boolean
        Get
            Return Me.ControlStatusBar.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.ControlStatusBar.Visible = value
        End Set
    End Property

    Public Property PropertiesPanelVisible() As Boolean
        Get
            Return Me.DescToolStripThing.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.DescToolStripThing.Visible = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Writes an Excel report of the folder to a fresh temp path and opens it through the shell. A
    ''' failure to launch the file gets its own message naming the file, separate from a failure to
    ''' build the report.
    ''' </summary>
    Private Sub quickReport()
        Try
            Dim fn As String = IO.Path.GetTempFileName()
            ' GetTempFileName creates an empty file, which is deleted so that only the .xls file
            ' with the same base name is left.
            IO.File.Delete(fn)
            fn = IO.Path.ChangeExtension(fn, ".xls")
            Dim rpt As New RepositoryFolderReport(Folder)
            rpt.CreateXLSReport(fn)
            Try
                Process.Start(fn)
            Catch ex As Exception
                MessageBoxes.SummaryReportFailedNoExcel(fn, ex)
            End Try
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBoxes.SummaryReportFailed(ex)
        End Try
    End Sub

    Private Sub newAnnotation()
        Try
            ' Plain folders only; a generator folder ignores this.
            If Me.FolderGenerator IsNot Nothing Then Exit Sub
            Me.populateForm()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a placeholder row with the folder image and starts label editing; the folder itself is
    ''' created in AfterLabelEdit only once a name is entered.
    ''' </summary>
    Private Sub newFolder()
        Try
            If Me.FolderGenerator IsNot Nothing Then Exit Sub
            Dim lvi As New ListViewItem
            lvi.ImageIndex = GetImageIndexForTypeDescription(RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(RepositoryFolder)))
            lvi.StateImageIndex = lvi.ImageIndex
            FolderListView.Items.Add(lvi)
            editLable(lvi, RenameAction.NewFolder)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates and saves an empty folder and opens its editor. The folder is returned even when
    ''' saving or opening failed, in which case the error is only logged.
    ''' </summary>
    Public Shared Function CreateEditNewFolder() As RepositoryFolder
        Dim rf As New RepositoryFolder
        Try
            rf.Persist()
            EditorFormFactory.OpenDefaultEditor(rf)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
        Return rf
    End Function

    ''' <summary>
    ''' A plain folder is reloaded by identifier from its repository, so changes saved elsewhere
    ''' appear; a generator folder is regenerated. On error the current rows are left in place.
    ''' </summary>
    Public Sub RefreshFolder()
        Try
            If Me.FolderGenerator Is Nothing Then
                Me._f = CType(_f.Repository.GetObject(_f.Identifier), RepositoryFolder)
            Else
                _f = Me.FolderGenerator.Generate
            End If
            Me.populateForm()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True between a relevant repository change and the idle refresh, so a burst of changes queues
    ''' only one Application.Idle handler.
    ''' </summary>
    Private _refreshPending As Boolean

    ''' <summary>
    ''' Changes to objects not linked from this folder are ignored; the changed handle is looked up
    ''' in the folder's items.
    ''' </summary>
    Private Sub RepositoryHasChangedSomethingWeMightBeInterestedIn(ByVal sender As Repository, ByVal e As Repository.ObjectChangedEventArgs)
        Try
            If Not _refreshPending Then
                If Me._f.Items.IndexOf(e.ObjectHandle) >= 0 Then
                    ' only care about this if it's in this folder
                    _refreshPending = True
                    AddHandler Application.Idle, AddressOf RefreshOnApplicationIdle
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unhooks itself first, so it runs once per queued change, and clears the pending flag in
    ''' Finally, so a failed refresh does not block later ones.
    ''' </summary>
    Private Sub RefreshOnApplicationIdle(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RemoveHandler Application.Idle, AddressOf RefreshOnApplicationIdle
            RefreshFolder()
        Catch ex As Exception
        Finally
            _refreshPending = False
        End Try
    End Sub

#Region " Handle Renaming "

    ''' <summary>
    ''' Set by editLable and read in AfterLabelEdit to decide what the edited text applies to.
    ''' </summary>
    Private _renameAction As RenameAction

    Private Sub RenameObjectLinkHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            editLable(FolderListView.SelectedItems.Item(0), RenameAction.Handle)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies each selected object's current description onto its link. The row index is used
    ''' directly on _f.Items, which relies on the rows being drawn in the folder's order.
    ''' </summary>
    Private Sub RenameObjectLinkWithCurrentHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            For Each i As Integer In FolderListView.SelectedIndices
                Dim repObj As RepositoryObject = _f.Repository.TryGetObject(_f.Items.Item(i))
                _f.Items.Item(i).Description = repObj.Description
            Next
            SaveChangesReloadRedraw()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RenameUnderlyingRepositoryObjectHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            editLable(FolderListView.SelectedItems.Item(0), RenameAction.ObjectAndHandle)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Label editing is switched on only for this edit and off again in AfterLabelEdit's Finally,
    ''' so ordinary clicks never start an edit.
    ''' </summary>
    Private Sub editLable(ByVal lvi As ListViewItem, ByVal renameAction As RenameAction)
        Me._renameAction = renameAction
        FolderListView.LabelEdit = True
        lvi.BeginEdit()
    End Sub

    ''' <summary>
    ''' The list view reports a Label of Nothing when an edit is cancelled, and in VB Nothing
    ''' compares equal to "", so cancelling is handled the same way as clearing the text.
    ''' </summary>
    Private Sub FolderListView_AfterRenameLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles FolderListView.AfterLabelEdit
        Try
            Dim lvi As ListViewItem = FolderListView.Items.Item(e.Item)
            Select Case Me._renameAction
                Case RenameAction.Handle, RenameAction.ObjectAndHandle
                    If e.Label = "" Then
                        e.CancelEdit = True
                        Exit Sub
                    End If
                    Dim rho As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
                    ' A Handle rename changes only the link text in this folder; ObjectAndHandle
                    ' also renames the object itself in the repository.
                    rho.Description = e.Label
                    If Me._renameAction = RenameAction.ObjectAndHandle Then
                        _f.Repository.RenameRepositoryObject(rho.Identifier, e.Label)
                    End If
                Case RenameAction.NewFolder
                    If e.Label = "" Then
                        'User has changed their mind
                        lvi.Remove()
                        Exit Sub
                    End If
                    ' The trimmed name is saved as a new folder, and the edit is cancelled so the
                    ' typed text is not kept on the placeholder. The row's Tag gets the new
                    ' handle, and the list is redrawn from _f.Items.
                    Dim rf As New RepositoryFolder(e.Label.Trim)
                    rf.Persist()
                    e.CancelEdit = True
                    Dim newRho As RepositoryObjectHandle = rf.CreateHandle
                    _f.Items.Add(newRho)
                    lvi.Tag = newRho
                    Me.populateForm()
            End Select
            ' Saves the folder so the new link text or new child link is stored. The empty-label
            ' paths skip this with Exit Sub, but Finally still turns label editing off.
            Me.SaveChangesReloadRedraw()
        Catch ex As Exception
        Finally
            FolderListView.LabelEdit = False
        End Try
    End Sub

    Private Enum RenameAction
        Handle
        ObjectAndHandle
        NewFolder
    End Enum

#End Region

#Region " Display Columns "

    Private Sub DescToolStripThing_DescriptionChanged(ByVal sender As System.Object, ByVal e As Replay.RepositoryObjectDescriptionChangeEventArgs) Handles DescToolStripThing.DescriptionChanged
        Try
            ' The control's Text follows the folder's new description, and the folder is then
            ' saved and reloaded.
            Me.Text = Me.Folder.Description
            SaveChangesReloadRedraw()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Columns chosen by the user or restored from a memento. An empty collection is stored and
    ''' returned as Nothing, so getDisplayColumns falls through to the next source.
    ''' </summary>
    Private Property MementoColumns() As RepositoryFolderDisplayColumnCollection
        Get
            If Me._memCols Is Nothing OrElse Me._memCols.Count = 0 Then
                Return Nothing
            End If
            Return Me._memCols
        End Get
        Set(ByVal value As RepositoryFolderDisplayColumnCollection)
            If value Is Nothing OrElse value.Count = 0 Then
                Me._memCols = Nothing
            Else
                Me._memCols = value
            End If
        End Set
    End Property
    Private _memCols As RepositoryFolderDisplayColumnCollection

    Public Sub ChangeDisplayColumns()
        Me.ChangeDisplayColumns(_f.Identifier)
    End Sub

    ''' <summary>
    ''' The dialog edits a deep copy, so cancelling leaves the current columns untouched; OK stores
    ''' the result and redraws with the cached attributes. When no columns have been chosen, the
    ''' dialog starts from Nothing.
    ''' </summary>
    Public Sub ChangeDisplayColumns(ByVal identifier As String)
        Try
            Dim uc As New FolderColumnsUserControl(If(Me.MementoColumns Is Nothing, Nothing, Me.MementoColumns.DeepClone))
            Dim form As New UserControlHostOKCancelForm("Display Columns", uc, True, True)
            Dim res As DialogResult = form.ShowDialog
            If res = DialogResult.OK Then
                Me.MementoColumns = uc.DisplayColumns
                Me.redrawList()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Drag "

    ''' <summary>
    ''' The flag is True only while DoDragDrop runs, which blocks until the drop ends, so DragOver
    ''' and DragDrop on this same list can tell an internal drag from one that started elsewhere.
    ''' </summary>
    Private Sub FolderListView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles FolderListView.ItemDrag
        Try
            _FolderListViewItemDrag = True
            ' A deep clone is dragged, so the receiver gets its own copies of the handles.
            FolderListView.DoDragDrop(Me.SelectedObjectHandles.DeepClone, DragDropEffects.Copy)
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            _FolderListViewItemDrag = False
        End Try
    End Sub

    Private _FolderListViewItemDrag As Boolean

    Private Sub FolderListView_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FolderListView.DragEnter
        Try
            ' Only handle collections are accepted, and only as a copy.
            If e.Data.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FolderListView_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FolderListView.DragOver
        Try
            ' An internal drag keeps the user's selection, because that selection is what is being
            ' moved.
            If Not _FolderListViewItemDrag Then
                ListViewHelper.SelectItemUnderMouse(FolderListView)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An internal drop moves the selection into the folder row under the pointer or reorders it;
    ''' an external drop copies into that folder row or is pasted at the selection.
    ''' </summary>
    Private Sub FolderListView_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FolderListView.DragDrop
        Try
            Dim index As Integer = ListViewHelper.GetIndexUnderMouse(FolderListView)
            ' Protect drop into folders in index
            Dim dropIntoFolder As Boolean = index >= 0 AndAlso LookupClassType(CType(FolderListView.Items.Item(index).Tag, RepositoryObjectHandle)) Is GetType(RepositoryFolder)
            If _FolderListViewItemDrag Then
                If Not _allowEdits Then Exit Sub
                If dropIntoFolder Then
                    moveHandleToSubFolder(index)
                Else
                    ' Dropping below the last row appends.
                    If index < 0 Then index = FolderListView.Items.Count
                    Dim dest As Integer = index
                    Dim col As New RepositoryObjectHandleCollection
                    For Each i As Integer In FolderListView.SelectedIndices
                        ' retrieve in order of selection assuming later selections mean 'after'
                        col.Add(_f.Items.Item(i))
                        ' Each selected row above the target moves the target up by one once it is
                        ' removed. With rows 0 to 6, rows 1 and 3 selected and a drop on row 5,
                        ' index becomes 3. After removal the list is 0,2,4,5,6, and inserting at 3
                        ' gives 0,2,4,1,3,5,6, so the moved rows land just before the row they
                        ' were dropped on.
                        If i < dest Then
                            ' adjust for pre-displaced items
                            index -= 1
                        End If
                    Next
                    For Each rho As RepositoryObjectHandle In col
                        _f.Items.Remove(rho)
                    Next
                    _f.Items.Insert(index, col)
                End If
                SaveChangesReloadRedraw()
            Else
                If dropIntoFolder Then
                    addHandlesToSubFolder(index, e)
                    SaveChangesReloadRedraw()
                Else
                    PasteFromDataObject(e.Data)
                End If
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies clones of the selected handles, except the target row itself, into the subfolder and
    ''' saves it, then removes the originals from this folder; the caller saves this folder.
    ''' </summary>
    Private Sub moveHandleToSubFolder(ByVal index As Integer)
        ' if there is only a single subfolder involved, allow drag drop to move between folders
        Try
            Dim rhf As RepositoryObjectHandle = CType(FolderListView.Items.Item(index).Tag, RepositoryObjectHandle)
            Dim rf As RepositoryFolder = CType(_f.Repository.GetObject(rhf), RepositoryFolder)
            ' Does nothing when the target row is this same folder, compared by identifier.
            If rf.Identifier = Me._f.Identifier Then Exit Sub
            ' gather content for subfolder addition
            Dim colSelected As New RepositoryObjectHandleCollection
            For Each i As Integer In FolderListView.SelectedIndices
                If i <> index Then
                    Dim rho As RepositoryObjectHandle = CType(FolderListView.Items.Item(i).Tag, RepositoryObjectHandle)
                    colSelected.Add(rho)
                End If
            Next
            If colSelected.Count = 0 Then Exit Sub
            ' add items to subfolder
            For Each rho As RepositoryObjectHandle In colSelected
                rf.Items.Add(CType(rho.Clone, RepositoryObjectHandle))
            Next
            rf.Persist()
            ' remove from this folder
            For Each rho As RepositoryObjectHandle In colSelected
                _f.Items.Remove(rho) ' the save will be controlled in the calling procedure
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the dragged handles into the subfolder under the pointer and saves it, leaving this
    ''' folder's links as they are; the caller then saves and redraws this folder.
    ''' </summary>
    Private Sub addHandlesToSubFolder(ByVal index As Integer, ByVal e As System.Windows.Forms.DragEventArgs)
        ' if there is only a single subfolder involved, allow drag drop to copy between folders
        Try
            Dim rhf As RepositoryObjectHandle = CType(FolderListView.Items.Item(index).Tag, RepositoryObjectHandle)
            Dim rf As RepositoryFolder = CType(_f.Repository.GetObject(rhf), RepositoryFolder)
            If rf.Identifier = Me._f.Identifier Then Exit Sub
            Dim rhc As RepositoryObjectHandleCollection = DragDropHelper.TryGetRepositoryObjectHandleCollection(e.Data)
            If rhc Is Nothing Then Exit Sub
            ' gather content for subfolder addition
            For Each rho As RepositoryObjectHandle In rhc
                rf.Items.Add(CType(rho.Clone, RepositoryObjectHandle))
            Next
            rf.Persist()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Export "

    ''' <summary>
    ''' Clones the selected handles and opens the repository connection form on its Export tab; the
    ''' handles wait in _exportFormItems, keyed by that form, until it closes.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' gather items
            Dim [handles] As New RepositoryObjectHandleCollection
            For Each lvi As ListViewItem In FolderListView.SelectedItems
                Dim rho As RepositoryObjectHandle = CType(lvi.Tag, RepositoryObjectHandle)
                [handles].Add(CType(rho.Clone, RepositoryObjectHandle))
            Next
            Dim repConnect As New RepositoryConnectionForm(RepositoryConnectionForm.OpeningTab.Export)
            repConnect.MdiParent = ParentForm.MdiParent
            _exportFormItems.Add(repConnect, [handles])
            AddHandler repConnect.Closed, AddressOf ExportTargetConnectionFormClosed
            repConnect.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps each open export connection form to the handles chosen when it was opened, so several
    ''' exports can be pending at once.
    ''' </summary>
    Private _exportFormItems As New System.Collections.Hashtable

    ''' <summary>
    ''' The entry is removed whatever the result; only an OK close starts the export from this
    ''' folder's repository into the repository the form connected to.
    ''' </summary>
    Private Sub ExportTargetConnectionFormClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim repConnect As RepositoryConnectionForm = CType(sender, RepositoryConnectionForm)
            Dim [handles] As RepositoryObjectHandleCollection = CType(_exportFormItems.Item(repConnect), RepositoryObjectHandleCollection)
            _exportFormItems.Remove(sender)
            If repConnect.DialogResult = DialogResult.OK Then
                Dim export As New RepositoryObjectExportForm(Me._f.Repository, repConnect.Repository, [handles])
                export.MdiParent = ParentForm.MdiParent
                export.Show()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " State "

    ''' <summary>
    ''' The last memento applied through the State setter.
    ''' </summary>
    Private _setState As RepositoryFolderControlVisualPropertyMemento

    ''' <summary>
    ''' The getter captures the user's columns, Nothing when none were chosen, and the folder
    ''' identifier, and returns Nothing in the designer. The setter restores the columns and redraws
    ''' with the cached attributes; a memento of another type fails the cast and is ignored.
    ''' </summary>
    Public Property State() As SetMemento Implements Replay.IVisualPropertyMemento.State
        Get
            If DesignMode Then
                Return Nothing
            End If
            Dim rfcvpm As New RepositoryFolderControlVisualPropertyMemento(MementoColumns)
            rfcvpm.Identifier = _f.Identifier
            Return rfcvpm
        End Get
        Set(ByVal Value As SetMemento)
            Try
                Me._setState = CType(Value, RepositoryFolderControlVisualPropertyMemento)
                If Me._setState IsNot Nothing Then
                    Me.MementoColumns = Me._setState.ColumnSettings
                    Me.redrawList()
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Event StateChanging As Replay.IVisualPropertyMemento.StateChangingEventHandler Implements Replay.IVisualPropertyMemento.StateChanging

#End Region

#Region " Menu Handlers "

    ''' <summary>
    ''' Maps a handle to a known type through its cached type attribute and the description table;
    ''' Nothing means the description matched no entry in the table.
    ''' </summary>
    Private Function LookupClassType(ByVal hand As RepositoryObjectHandle) As Type
        Static typekey As String = SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Type)
        Dim obj As String = ObjectProps.KeyValue(hand.Identifier, typekey)
        Dim typeIndex As Integer = Array.IndexOf(_lookupTypeDescriptions, obj)
        If typeIndex < 0 Then Return Nothing
        Return _lookupTypes(typeIndex)
    End Function

    Private Shared _lookupTypes As Type()
    Private Shared _lookupTypeDescriptions As String()
    Private Shared _lookupListImagelistIndex As Integer()
    ''' <summary>
    ''' Builds three parallel tables once for the class: each type, its description from
    ''' RepositoryObjectTypeDescriptionFactory, and its image index, which is its position plus one
    ''' so that index 0 is left for unknown types.
    ''' </summary>
    Shared Sub New()

        ' lookup types for returning images from descriptions and object types
        _lookupTypes = New System.Type() _
            {GetType(DataSource), GetType(DataSourceCommandBase), GetType(RepositoryPassphraseChallenge), GetType(RepositoryFolder), GetType(AnonimousDataset), _
             GetType(DataSourceAggregate), GetType(DataSourceAggregateDrilldown), GetType(AnnotationRepositoryObject), GetType(DatasetComparison), _
             GetType(DatasetComparisonResultSetRepositoryObject), GetType(DatasetChartRepositoryObject), GetType(RuleTreeDiscoveryModelRepositoryObject), _
             GetType(DataSourceRuleTreeCommand), GetType(DataSourceSnapshotCommand)}
        ReDim _lookupTypeDescriptions(_lookupTypes.Length - 1)
        ReDim _lookupListImagelistIndex(_lookupTypes.Length - 1)
        For i As Integer = 0 To _lookupTypes.Length - 1
            _lookupTypeDescriptions(i) = RepositoryObjectTypeDescriptionFactory.TypeDescription(_lookupTypes(i))
            _lookupListImagelistIndex(i) = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Array.IndexOf gives -1 for an unknown description, so unknown types get image 0 and the type
    ''' at position i gets image i + 1. RepositoryFolder, fourth in the table, gets image 4.
    ''' </summary>
    Public Shared Function GetImageIndexForTypeDescription(ByVal objectType As String) As Integer
        Dim index As Integer = Array.IndexOf(_lookupTypeDescriptions, objectType)
        Return index + 1
    End Function

    Private Sub NewFolderToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFolderToolStripButton.Click
        newFolder()
    End Sub

    Private Sub CutToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripButton.Click
        ClipboardCut()
    End Sub

    Private Sub CopyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripButton.Click
        ClipboardCopy()
    End Sub

    Private Sub PasteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripButton.Click
        ClipboardPaste()
    End Sub

    ''' <summary>
    ''' The split button's own click executes the whole folder at once, the same as its Execute menu
    ''' entry.
    ''' </summary>
    Private Sub ExecuteToolStripSplitButton_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripSplitButton.ButtonClick
        ExecuteFolder(True)
    End Sub

    Private Sub ExecuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripMenuItem.Click
        ExecuteFolder(True)
    End Sub

    ''' <summary>
    ''' Opens the mapping form for the whole folder without running it straight away.
    ''' </summary>
    Private Sub MapAndExecuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapAndExecuteToolStripMenuItem.Click
        ExecuteFolder(False)
    End Sub

    Private Sub RefreshToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripButton.Click
        RefreshFolder()
    End Sub

    Private Sub QuickReportToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickReportToolStripButton.Click
        quickReport()
    End Sub

    Private Sub DisplayColumnsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayColumnsToolStripButton.Click
        ChangeDisplayColumns()
    End Sub

#End Region

End Class
