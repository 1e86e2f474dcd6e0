''' <summary>
''' Loads repository objects, either from a handle collection or as one transient object, and builds
''' a dependency tree by following each object's references recursively. From that walk it derives
''' an execution order in which dependencies come first. It also merges the data-source maps of any
''' objects that supply them and gives each merged source its own editor tab. Execution runs on a
''' worker thread that calls CloneAndExecute on each object, passing one shared context that carries
''' the data-source and description mappings. When the run ends, a result tab lists the cloned
''' handles. MapObjects is the cache shared by loading and execution, and the graph must be built
''' before the source editors because the editors are made from what the walk merged.
''' </summary>
Public Class RepositoryObjectMappingForm

#Region "Mapping Object Administration"
    'Map management
    Private Repository As Repository
    ''' <summary>
    ''' Set only by the handle-collection constructors; Load prefers it over InitialTransientObject
    ''' when both could apply.
    ''' </summary>
    Private InitalMapHandles As RepositoryObjectHandleCollection = Nothing
    Private InitialTransientObject As RepositoryObject = Nothing
    Public DefaultDataSource As DataSource
    Public DefaultAnsiObject As AnsiMetaDataObject

    ''' <summary>
    ''' Cache keyed by object identifier: each fetched or added object is stored once, and execution
    ''' looks objects up here using the keys in ExecutionSequence.
    ''' </summary>
    Private MapObjects As New Dictionary(Of String, RepositoryObject)
    ''' <summary>
    ''' Maps each identifier to its display name; it starts as the object's Description, changes
    ''' when a tree label is edited, and is handed to the execution context.
    ''' </summary>
    Private DescriptionMappings As New Dictionary(Of String, String)
    ''' <summary>
    ''' Returns the cached instance when there is one, so repeated references resolve to the same
    ''' object; otherwise it fetches from the repository and registers the result. A null result is
    ''' not cached, so a later call asks the repository again.
    ''' </summary>
    Private Function GetObject(ByVal hand As RepositoryObjectHandle) As RepositoryObject
        If (MapObjects.ContainsKey(hand.Identifier)) = True Then Return MapObjects.Item(hand.Identifier)
        Dim ro As RepositoryObject = Repository.GetObject(hand)
        If (ro Is Nothing = False) Then AddMappingObject(ro)
        Return ro
    End Function
    ''' <summary>
    ''' Dictionary.Add throws on a duplicate identifier, so each object must be added only once;
    ''' GetObject ensures this by checking the cache first.
    ''' </summary>
    Private Sub AddMappingObject(ByVal ro As RepositoryObject)
        MapObjects.Add(ro.Identifier, ro)
        addMappingAction(ro)
        DescriptionMappings.Add(ro.Identifier, ro.Description)
    End Sub

    ''' <summary>
    ''' A null label means the edit was cancelled, so nothing changes. Otherwise the name is stored
    ''' against the identifier and applied to every node showing that object, since one object can
    ''' appear under several parents.
    ''' </summary>
    Private Sub DependenciesTreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles DependenciesTreeView.AfterLabelEdit
        Try
            If e.Label Is Nothing Then Return
            Dim selectedNode As RepositoryObject = DependenciesTreeView.SelectedNode.Tag
            DescriptionMappings.Item(selectedNode.Identifier) = e.Label
            renameDependenciesTreeviewLables(selectedNode.Identifier, e.Label, DependenciesTreeView.Nodes)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recursive depth-first walk over the whole tree; nodes whose Tag is not a RepositoryObject
    ''' are not renamed, but their children are still visited.
    ''' </summary>
    Private Sub renameDependenciesTreeviewLables(ByVal id As String, ByVal newName As String, ByVal tnc As TreeNodeCollection)
        For Each tn As TreeNode In tnc
            Dim ro As RepositoryObject = TryCast(tn.Tag, RepositoryObject)
            If ro Is Nothing = False Then
                If ro.Identifier = id Then
                    tn.Text = newName
                End If
            End If
            renameDependenciesTreeviewLables(id, newName, tn.Nodes)
        Next
    End Sub

#End Region
    Public Sub New(ByVal rep As Repository, ByVal rhc As RepositoryObjectHandleCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Repository = rep
        InitalMapHandles = rhc
    End Sub
    Public Sub New(ByVal rep As Repository, ByVal tansientObject As RepositoryObject)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Repository = rep
        InitialTransientObject = tansientObject
    End Sub

    ''' <summary>
    ''' When true, Load starts execution at once with the default targets, and the Execute button
    ''' stays disabled after the run.
    ''' </summary>
    Private _executeAtOnce As Boolean

    Public Sub New(ByVal rep As Repository, ByVal rhc As RepositoryObjectHandleCollection, ByVal executeAtOnce As Boolean)
        Me.New(rep, rhc)

        _executeAtOnce = executeAtOnce

    End Sub


    ''' <summary>
    ''' The order matters: populating builds the graph, the graph walk fills MergedDataSourceMaps,
    ''' and buildSourceEditors turns those into tabs. Any exception during load closes the form.
    ''' </summary>
    Private Sub RepositoryObjectMappingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            DependenciesTreeView.ImageList = SharedFolderImageList()
            If (InitalMapHandles Is Nothing = False) Then
                populateMappingControls(InitalMapHandles)
            ElseIf (InitialTransientObject Is Nothing = False) Then
                populateMappingControls(InitialTransientObject)
            End If
            buildSourceEditors()
            DependenciesTreeView.ExpandAll()
            ' With the executeAtOnce flag the mapping is run at once, with the default targets
            ' and no chance to edit.
            If (_executeAtOnce = True) Then
                ExecuteButton.Enabled = False
                Execute()
            End If
        Catch ex As Exception
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Each handle that resolves becomes a root node; handles that resolve to nothing are skipped.
    ''' On failure it logs the error, shows a message and rethrows, so Load closes the form.
    ''' </summary>
    Private Sub populateMappingControls(ByVal rhc As RepositoryObjectHandleCollection)
        Try
            For Each rh As RepositoryObjectHandle In rhc
                Dim ro As RepositoryObject = GetObject(rh)
                If (ro Is Nothing = False) Then addInitialReferingObject(ro)
            Next

            buildExecutionGraph()

        Catch exception As Exception
            TraceLog.Log(exception)
            cantReadObject()
            Throw exception
        End Try
    End Sub

    ''' <summary>
    ''' A transient object is not fetched from the repository, so it is put in the cache directly
    ''' before becoming the only root.
    ''' </summary>
    Private Sub populateMappingControls(ByVal ro As RepositoryObject)
        Try
            AddMappingObject(ro)
            addInitialReferingObject(ro)

            buildExecutionGraph()

        Catch exception As Exception
            TraceLog.Log(exception)
            cantReadObject()
            Throw exception
        End Try
    End Sub

    Private Function cantReadObject() As MsgBoxResult
        Return MsgBox("Unable to read some objects, check they are saved, not deleted" + ControlChars.CrLf + _
        "and that the correct passphrase has been used.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, _
                      "Unable to read all objects to be mapped")
    End Function

    Private DataSourceMappings As New List(Of DataSourceMapping)

    Private MergedDataSourceMaps As New List(Of DataSourceMapSource)

    ''' <summary>
    ''' Each source section is matched to an existing merged entry with an equal data source, where
    ''' two null sources also count as a match. If there is no match, a new entry is created, and
    ''' the section's objects are then appended to it. Example: map A with sources X and Y, then map
    ''' B with X, gives two entries, with X holding the objects from both maps.
    ''' </summary>
    Private Sub addDataSourceMapping(ByVal dsm As IDataSourceMap)
        Try
            For Each dms As DataSourceMapSource In dsm.Sources ' Each dms is for a datasource
                ' Locate DataSourceMapSource in MergedSources with the same DS if there is one

                Dim mds As DataSourceMapSource = Nothing
                For Each omds As DataSourceMapSource In MergedDataSourceMaps ' omds is existing Merged Datasource for dms datasource
                    ' The two empty branches fall through to the match; only the Else skips. A
                    ' non-null source compared with a null merged source goes to Else.
                    If dms.DataSource Is Nothing AndAlso omds.DataSource Is Nothing Then
                    ElseIf (omds.DataSource Is Nothing = False AndAlso omds.DataSource.Equals(dms.DataSource)) Then

                    Else
                        Continue For
                    End If
                    mds = omds
                    Exit For
                Next

                ' If not, create one
                If (mds Is Nothing) Then
                    ' Cloned so the merged entry does not share the map's own DataSource instance.
                    Dim mds_DS As DataSource = CType(If(dms.DataSource Is Nothing, Nothing, dms.DataSource.Clone), DataSource)
                    mds = New DataSourceMapSource(mds_DS)
                    MergedDataSourceMaps.Add(mds)
                End If

                mds.Objects.AddRange(dms.Objects)
            Next
        Catch ex As Exception
            ' carry on
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one tab per merged source. Each user control's MapResult is added to the list passed
    ''' to execution, so that list follows the order of MergedDataSourceMaps. The tab's tagged
    ''' mapping targets DefaultDataSource when it is set, and otherwise the source itself.
    ''' </summary>
    Private Sub buildSourceEditors()
        Try
            For Each DataSourceMap As DataSourceMapSource In MergedDataSourceMaps

                Dim map As New DataSourceMapping(DataSourceMap.DataSource, If(DefaultDataSource Is Nothing = False, DefaultDataSource, DataSourceMap.DataSource))
                Dim tp As New TabPage
                tp.Text = If(DataSourceMap.DataSource Is Nothing, "<No Source>", DataSourceMap.DataSource.ToString)
                tp.Tag = map

                Dim uc As New DataSourceMappingUserControl(DataSourceMap, Me.DefaultDataSource, Me.DefaultAnsiObject)
                DataSourceMappings.Add(uc.MapResult)

                uc.Dock = DockStyle.Fill
                tp.Controls.Add(uc)
                MappingTabControl.TabPages.Add(tp)
            Next
        Catch ex As Exception

        End Try
    End Sub

#Region "Map Object Execution Prioritisation"

    ''' <summary>
    ''' Every cached object is given Refresh; nothing in this class sets None.
    ''' </summary>
    Private MappingActions As New Dictionary(Of String, ExecutionAction)
    ' not going to bother linking these up, its just too much bl00dy work. Instead we'll rely on dependancie lists rather than exec lists. :-(
    Private Enum ExecutionAction
        None
        Refresh
    End Enum
    Private Sub addMappingAction(ByVal ro As RepositoryObject)
        If MappingActions.ContainsKey(ro.Identifier) = False Then MappingActions.Add(ro.Identifier, ExecutionAction.Refresh)
    End Sub

    ''' <summary>
    ''' Identifiers are added in post-order of the dependency walk, after all of the object's
    ''' references, so dependencies execute before their dependents. The Contains check keeps an
    ''' identifier at its first position.
    ''' </summary>
    Private ExecutionSequence As New Specialized.StringCollection
    Private Sub addExecutionSequence(ByVal ro As RepositoryObject)
        If ExecutionSequence.Contains(ro.Identifier) = False Then ExecutionSequence.Add(ro.Identifier)
    End Sub
    Private Sub addInitialReferingObject(ByVal ro As RepositoryObject)
        Try
            Dim tn As TreeNode = TreeViewHelper.CreateTreeNode(ro.Description, ro, ReferencedObjectImageIndex(ro))
            DependenciesTreeView.Nodes.Add(tn)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Identifiers already expanded during the current build; it is shared across all roots, so an
    ''' object reached twice is expanded and sequenced only once.
    ''' </summary>
    Private VistedObjects As New Specialized.StringCollection

    Private Sub buildExecutionGraph()
        VistedObjects.Clear()

        For Each tn As TreeNode In DependenciesTreeView.Nodes
            buildExecutionGraph(tn)
        Next


    End Sub
    ''' <summary>
    ''' Depth-first: marks the object as visited, merges its data-source map if it has one, then
    ''' adds a child node for each resolvable reference and recurses, and finally appends itself to
    ''' ExecutionSequence. A second visit returns at once and leaves that node without children.
    ''' </summary>
    Private Sub buildExecutionGraph(ByVal tn As TreeNode)
        Dim ro As RepositoryObject
        Try
            ro = TryCast(tn.Tag, RepositoryObject)

            If ro Is Nothing Then Return
            If (VistedObjects.Contains(ro.Identifier) = True) Then
                Return
            Else
                VistedObjects.Add(ro.Identifier)
            End If

            If (TypeOf ro Is IDataSourceMap) Then
                addDataSourceMapping(ro)
            End If
            Dim rhc As RepositoryObjectHandleCollection
            ' A Tag that implements IReferencesMap supplies its own reference list in place of
            ' ro.References.
            If (TypeOf tn.Tag Is IReferencesMap) Then
                rhc = CType(tn.Tag, IReferencesMap).References
            Else
                rhc = ro.References
            End If

            For Each rh As RepositoryObjectHandle In rhc
                Dim reference As RepositoryObject = GetObject(rh)
                If (reference Is Nothing = False) Then
                    ' Walks up the ancestors; if the reference is already an ancestor, Continue
                    ' For moves on to the next handle, so a cycle such as A to B to A does not
                    ' nest forever.
                    Dim pntn As TreeNode = tn.Parent
                    While pntn Is Nothing = False
                        If (pntn.Tag Is reference) Then Continue For
                        pntn = pntn.Parent
                    End While
                    Dim tn_r = TreeViewHelper.CreateTreeNode(reference.Description, reference, ReferencedObjectImageIndex(reference))
                    tn.Nodes.Add(tn_r)
                    buildExecutionGraph(tn_r)
                End If
            Next

            addExecutionSequence(ro)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all form instances and built once, from clones of a RepositoryFolderControl's
    ''' 16-pixel images.
    ''' </summary>
    Private Shared _folderImages As ImageList
    Private Shared Function SharedFolderImageList() As ImageList
        If _folderImages Is Nothing Then
            _folderImages = New ImageList
            Dim rfc As New RepositoryFolderControl
            For idx As Int32 = 0 To rfc.ImageList16.Images.Count - 1
                _folderImages.Images.Add(CType(rfc.ImageList16.Images.Item(idx).Clone, Drawing.Image))
            Next
        End If
        Return _folderImages
    End Function
    ''' <summary>
    ''' Falls back to image 0 if the type description or image lookup throws.
    ''' </summary>
    Private Function ReferencedObjectImageIndex(ByVal ro As RepositoryObject) As Integer
        Try
            Dim rot As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(ro.GetType)
            Return RepositoryFolderControl.GetImageIndexForTypeDescription(rot)
        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region

    Private Sub ExecuteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteButton.Click
        ExecuteButton.Enabled = False
        Execute()
    End Sub

    ''' <summary>
    ''' Shows the progress tab first so that progress messages have somewhere to go, then runs the
    ''' work on a separate thread to keep the UI responsive.
    ''' </summary>
    Private Sub Execute()
        Try
            showProgressTab()
            Dim th As New Threading.Thread(AddressOf ExecuteThreadStart)
            th.Start()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Created once per form and reused on later runs; its text is cleared at the start of each
    ''' run.
    ''' </summary>
    Private ProgressTabPage As New TabPage("Progress")
    Private ProgressRichTextBox As New RichTextBox() With {.Dock = DockStyle.Fill}
    Private Sub showProgressTab()
        If (MappingTabControl.TabPages.Contains(ProgressTabPage) = False) Then
            ProgressTabPage.Controls.Add(ProgressRichTextBox)
            MappingTabControl.TabPages.Add(ProgressTabPage)
        End If
        MappingTabControl.SelectedTab = ProgressTabPage
        ProgressRichTextBox.Clear()
    End Sub

    Public Delegate Sub AppendProgressDelegate(ByVal msg As String)

    Private _lastExecutionContext As RepositoryObjectExecutionContext

    ''' <summary>
    ''' Walks ExecutionSequence in dependency order using one context shared by all objects. Keys
    ''' for which the context already holds a cloned handle are skipped, and non-executable objects
    ''' or None actions are recorded as null actions. When an object fails, the user is asked
    ''' whether to continue; answering No rethrows and ends the loop.
    ''' </summary>
    Private Sub ExecuteThreadStart()
        Try
            Dim roec As New RepositoryObjectExecutionContext
            roec.DataSourceMappings = Me.DataSourceMappings
            roec.DescriptionMappings = Me.DescriptionMappings
            _lastExecutionContext = roec

            For Each execKey As String In ExecutionSequence
                Try
                    If roec.ClonedObjectHandle(execKey) Is Nothing Then
                        Dim ro As RepositoryObject = MapObjects(execKey)
                        Dim mappingAction As ExecutionAction = MappingActions(ro.Identifier)
                        Select Case mappingAction

                            Case ExecutionAction.None
                                roec.AddNullAction(ro)
                            Case ExecutionAction.Refresh

                                Dim roe As IRepositoryObjectExecutable = TryCast(ro, IRepositoryObjectExecutable)
                                If (roe Is Nothing = False) Then
                                    ' Invoke runs AppendProgress on the UI thread, because the
                                    ' rich text box belongs to that thread; this worker waits
                                    ' until the text has been appended.
                                    Invoke(New AppendProgressDelegate(AddressOf AppendProgress), _
                                                     ro.Description + " Starting")
                                    roe.CloneAndExecute(roec)
                                    Invoke(New AppendProgressDelegate(AddressOf AppendProgress), _
                                                     ro.Description + " Complete")

                                Else
                                    roec.AddNullAction(ro)
                                End If

                        End Select
                    End If
                Catch ex As Exception
                    If (MessageBoxes.ObjectExecutionFailedContinueYN(ex) = MsgBoxResult.No) Then Throw ex
                End Try
            Next
        Catch ex As Exception

        Finally
            ' Runs whether the loop finished or stopped, and marshals the result tab onto the UI
            ' thread.
            FormHelper.InvokeUnlessClosed(Me, New Threading.ThreadStart(AddressOf AddExecutionResultTab))
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the Execute button only for manual runs, not when the form started with
    ''' executeAtOnce.
    ''' </summary>
    Private Sub AddExecutionResultTab()
        If (_executeAtOnce = False) Then ExecuteButton.Enabled = True
        Try


            Dim tp As New TabPage("Result")

            Dim rf As New RepositoryFolder(lastExecutionResults)

            Dim rfc As New RepositoryFolderControl(rf, False, False, False, False)
            rfc.Dock = DockStyle.Fill

            tp.Controls.Add(rfc)
            MappingTabControl.TabPages.Add(tp)
            MappingTabControl.SelectedTab = tp
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one cloned handle per key, in execution order, from the last run's context.
    ''' </summary>
    Private Function lastExecutionResults() As RepositoryObjectHandleCollection
        Dim rhc As New RepositoryObjectHandleCollection

        For Each execKey As String In ExecutionSequence
            rhc.Add(CType(_lastExecutionContext.ClonedObjectHandle(execKey).Clone, RepositoryObjectHandle))
        Next

        Return rhc
    End Function

    ''' <summary>
    ''' Writes each line as the long time, a space, the message, then CRLF.
    ''' </summary>
    Private Sub AppendProgress(ByVal msg As String)
        ProgressRichTextBox.AppendText(Now.ToLongTimeString)
        ProgressRichTextBox.AppendText(" ")
        ProgressRichTextBox.AppendText(msg)
        ProgressRichTextBox.AppendText(ControlChars.CrLf)
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Close()
    End Sub

    Private Sub DependenciesTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DependenciesTreeView.AfterSelect

    End Sub
End Class
