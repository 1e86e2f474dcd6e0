''' <summary>
''' This user control takes a set of ADO objects that were gathered from multiple data sources.
''' It displays an editor that allows someone to map these objects to some target data source.
''' Currently this is aimed at combining the metadata graphs from multiple extract packages
''' and mapping them to a single target data source, but it will also be used to convert
''' text relationships to relationships in the target data source.
''' </summary>
''' <remarks></remarks>
Public Class DataSourceMappingUserControl
    Private MapSource As DataSourceMapSource
    Public DefaultDataSource As DataSource
    Public DefaultAnsiObject As AnsiMetaDataObject
    Public MapResult As DataSourceMapping

    Private _rep As Repository = Repository.DefaultRepository

    ''' <summary>
    ''' Maps the specified DataSourceMapping object. Note this doesn't modify the original datasource mapping,
    ''' rather it creates a new one.
    ''' </summary>
    ''' <param name="map"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal map As DataSourceMapSource, ByVal defaultSource As DataSource, ByVal defaultMap As AnsiMetaDataObject)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.MapSource = map
        Me.DefaultAnsiObject = defaultMap
        Me.DefaultDataSource = defaultSource
        ' Source stays the map's own data source. Target is the default data source when one is
        ' given and otherwise falls back to the source itself. A Nothing map throws here.
        Me.MapResult = New DataSourceMapping(map.DataSource, If(DefaultDataSource IsNot Nothing, DefaultDataSource, map.DataSource))
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    '''   Called when the user control is first loaded. Fills in the source, the target data sources
    ''' and the metadata mappings.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataSourceMappingUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The order matters. populateSource reads MapResult.Source. Selecting a combo entry
            ' raises SelectedIndexChanged, which overwrites MapResult.Target before the tree is
            ' built. Any exception is swallowed, so the control can load half filled.
            Me.populateSource()
            Me.populateTargetDataSources()
            Me.populateMetaDataMappings()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This method populates the set of target data sources.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub populateTargetDataSources()
        Try

            Dim i2 As Int32
            Dim defaultsel As Int32 = -1, selidx As Int32 = -1
            Dim adag As New AllDataSourceDocGenerator(Me._rep)
            ' When several entries match, the later one wins, because each match overwrites the
            ' saved index.
            For Each rbd As RepositoryObjectHandle In adag.Generate.Items 'list of datasources
                Dim dso As DataSource = CType(_rep.TryGetObject(rbd), DataSource)
                i2 = Me.TargetDataSourceComboBox.Items.Add(dso) 'adds datasource object to to target datasources combo box
                If dso.Equals(Me.MapSource.DataSource) Then
                    selidx = i2
                End If
                If Me.DefaultDataSource IsNot Nothing AndAlso Me.DefaultDataSource.Equals(dso) Then
                    defaultsel = i2
                End If

            Next

            ' The priority is the default data source, then the source's own data source, then the
            ' first entry. With an empty list nothing is selected and MapResult.Target keeps the
            ' value set in the constructor.
            If defaultsel >= 0 Then
                Me.TargetDataSourceComboBox.SelectedIndex = defaultsel 'the default data source
            ElseIf selidx >= 0 Then
                Me.TargetDataSourceComboBox.SelectedIndex = selidx 'the source data source
            ElseIf Me.TargetDataSourceComboBox.Items.Count > 0 Then
                Me.TargetDataSourceComboBox.SelectedIndex = 0 'no match
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This method handles the selection of a target data source.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TargetDataSourceComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetDataSourceComboBox.SelectedIndexChanged
        Try
            Dim tds = CType(Me.TargetDataSourceComboBox.SelectedItem, DataSource)
            ' Replaces the target chosen in the constructor with the user's pick.
            Me.MapResult.Target = tds
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' This method handles setting up an editor for the source datasource mapping.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BrowseSourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseSourceButton.Click
        Try
            If Me.MapSource.DataSource Is Nothing Then
                Return
            End If
            EditorFormFactory.OpenDataSourceBrowser(Me.MapSource.DataSource)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BrowseTargetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseTargetButton.Click
        Try

            Dim tds = CType(Me.TargetDataSourceComboBox.SelectedItem, DataSource)
            EditorFormFactory.OpenDataSourceBrowser(tds)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' This method shows the description of the source data source.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub populateSource()
        Try
            Me.FromDescLable.Text = Me.DataSourceDesc(Me.MapResult.Source)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This function returns a string describing a datasource.
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DataSourceDesc(ByVal ds As DataSource) As String
        If ds Is Nothing Then
            Return "None"
        End If
        Return ds.ToString
    End Function

    ''' <summary>
    ''' This function returns a collection holding the metadata objects of the map source.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function uniqueObjects() As AnsiMetaDataObjectCollection
        Dim res As New AnsiMetaDataObjectCollection(True)

        For Each amd As AnsiMetaDataObject In Me.MapSource.Objects
            res.Add(amd)
        Next
        Return res

    End Function

    ''' <summary>
    ''' This procedure populates the metadata mapping tree view.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub populateMetaDataMappings()
        Try
            ' Every object is inserted from the root nodes at depth 0, so objects that share
            ' leading levels share tree nodes.
            For Each meta As AnsiMetaDataObject In Me.uniqueObjects
                Me.addMetaDataMapping(Me.MetaDataObjectsTreeView.Nodes, 0, meta)
            Next
            ' Expanding happens once, after all objects are inserted, rather than per node.
            Me.MetaDataObjectsTreeView.ExpandAll()
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' This procedure adds the metadata object to the MetadataTreeview control.
    ''' </summary>
    ''' <param name="tnc"></param>
    ''' <param name="depth"></param>
    ''' <param name="amd"></param>
    ''' <remarks></remarks>
    Private Sub addMetaDataMapping(ByVal tnc As TreeNodeCollection, ByVal depth As Integer, ByVal amd As AnsiMetaDataObject)
        Try
            ' Tree depth, node level and AnsiMetaDataObject.Level are used as the same number
            ' throughout.
            Dim level As AnsiMetaDataObject.Level = CType(depth, AnsiMetaDataObject.Level)
            Dim lowestLevel = amd.ObjectType
            Dim mapping As AnsiMetaDataObjectMapping
            For Each tn As TreeNode In tnc
                mapping = CType(tn.Tag, AnsiMetaDataObjectMapping)
                ' A matching node already covers this level, so the object continues below it. An
                ' object already present adds no node and no mapping.
                If mapping.Source.Item(level) = amd.Item(level) Then
                    'the item matches this level
                    If level < lowestLevel Then
                        'recurse down to the lowest level
                        Me.addMetaDataMapping(tn.Nodes, depth + 1, amd)
                    End If
                    Return
                End If
            Next

            ' If we get here, the the new tree node needs to be added at this level.
            ' first compute the source object (just set the level below this one to nothing.
            Dim sorceObj As AnsiMetaDataObject
            ' Below level 4 the node's source keeps only this level and those above it. Level 4
            ' and deeper keep the whole object.
            If CInt(level) < 4 Then
                sorceObj = amd.CloneAndTruncate(AnsiMetaDataObject.SubLevel(level))
            Else
                sorceObj = CType(amd.Clone, AnsiMetaDataObject)
            End If
            ' The destination starts as a copy of the source, so an unedited node maps each part
            ' to itself.
            Dim destObj = CType(sorceObj.Clone, AnsiMetaDataObject)
            'take the value from the default ado object when one is given
            If CInt(level) < 4 AndAlso Me.DefaultAnsiObject IsNot Nothing Then
                ' Only this node's own value is taken from the default object. Level 4 and deeper
                ' are never defaulted.
                destObj.Item = Me.DefaultAnsiObject.Item(level)
            End If
            mapping = New AnsiMetaDataObjectMapping(sorceObj, destObj)
            ' Empty sources still get a tree node, but their mapping is not added to MapResult, so
            ' edits on that node never reach the result.
            If Not sorceObj.IsEmpty Then
                Me.MapResult.ObjectMappings.Add(mapping)
            End If

            ' The node's Tag is the same mapping instance held in MapResult.ObjectMappings.
            ' Editing the Tag is how edits reach the result.
            Dim tn2 As TreeNode = TreeViewHelper.CreateTreeNode(Me.amdMappingTreeviewText(mapping), mapping, depth)
            tnc.Add(tn2)

            ' Recursion stops at the object's own type level.
            If level < lowestLevel Then
                Me.addMetaDataMapping(tn2.Nodes, depth + 1, amd)
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the text used by the node representing this metadata item.
    ''' </summary>
    ''' <param name="amdm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function amdMappingTreeviewText(ByVal amdm As AnsiMetaDataObjectMapping) As String
        Dim source As String = amdm.Source.Item
        If source = "" Then
            ' An empty value is shown as a pair of quote characters so it stays visible. An empty
            ' target under source Orders reads: Orders => "".
            source = """" & """"
        End If
        Dim target As String = amdm.Target.Item
        If target = "" Then
            target = """" & """"
        End If
        Return source & " => " & target
    End Function

    ''' <summary>
    ''' Updates the user interface when a new treeview node is selected with the information of that node.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetaDataObjectsTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MetaDataObjectsTreeView.AfterSelect
        Try
            'update the text box
            Dim tn As TreeNode = Me.MetaDataObjectsTreeView.SelectedNode
            If tn IsNot Nothing Then
                Dim amdm As AnsiMetaDataObjectMapping = CType(tn.Tag, AnsiMetaDataObjectMapping)
                ' Setting the text raises TextChanged for this node. The mapping is rewritten only
                ' when the trimmed text differs from the stored target.
                Me.TargetMetadataTextBox.Text = amdm.Target.Item
                ' The image is picked by depth, which assumes ImageList16 is ordered by level. It
                ' holds six images, indexes 0 to 5.
                Me.MetadataImageLabel.ImageIndex = tn.Level
            Else
                Me.TargetMetadataTextBox.Text = ""
                Me.MetadataImageLabel.ImageIndex = 0
            End If
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles the change event when a new value is placed in the metadata textbox.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TargetMetadataTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetMetadataTextBox.TextChanged
        Try
            'get the treenode
            Dim tn As TreeNode = Me.MetaDataObjectsTreeView.SelectedNode
            If tn IsNot Nothing Then
                ' Text is trimmed before being compared and stored, so surrounding spaces never
                ' enter a mapping.
                Dim newValue As String = Me.TargetMetadataTextBox.Text.Trim
                Dim mapping As AnsiMetaDataObjectMapping = CType(tn.Tag, AnsiMetaDataObjectMapping)
                If StringHelper.Compare(mapping.Target.Item, newValue) <> 0 Then
                    'change all of the children here
                    Me.changeMetadataValue(tn, CType(tn.Level, AnsiMetaDataObject.Level), newValue)
                End If
                ' Refreshed even when nothing changed.
                tn.Text = Me.amdMappingTreeviewText(mapping)
            End If
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles the dragging of a treeview node.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetaDataObjectsTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MetaDataObjectsTreeView.DragOver, _
        TargetMetadataTextBox.DragOver
        Try
            ' Data that is not a metadata object leaves the effect at None, which refuses the
            ' drop.
            Dim amd As AnsiMetaDataObject = DragDropHelper.TryGetAnsiMetaDataObject(e.Data)
            Dim deffect As DragDropEffects
            If amd IsNot Nothing Then
                deffect = DragDropEffects.Copy
                'set the selected node here
                If sender Is Me.MetaDataObjectsTreeView Then
                    Me.MetaDataObjectsTreeView.SelectedNode = TreeViewHelper.GetNodeAtPoint(Me.MetaDataObjectsTreeView, e)
                End If
            End If
            e.Effect = deffect
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles the dropping of a treeview node.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetaDataObjectsTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MetaDataObjectsTreeView.DragDrop, _
        TargetMetadataTextBox.DragDrop
        Try
            Dim amd As AnsiMetaDataObject = DragDropHelper.TryGetAnsiMetaDataObject(e.Data)
            Dim tn As TreeNode = Me.MetaDataObjectsTreeView.SelectedNode
            Dim amdm As AnsiMetaDataObjectMapping = CType(tn.Tag, AnsiMetaDataObjectMapping)
            Dim t2 As TreeNode = tn
            'apply the dropped values from the selected node up to the root
            Do While t2 IsNot Nothing
                Dim level As AnsiMetaDataObject.Level = CType(t2.Level, AnsiMetaDataObject.Level)
                Me.changeMetadataValue(t2, level, amd.Item(level))
                t2 = t2.Parent
            Loop
            ' Shows the new target. The resulting TextChanged finds it unchanged and only
            ' refreshes the node text.
            Me.TargetMetadataTextBox.Text = amdm.Target.Item
        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Used internally to change the metadata values. Modifies both the underlying map
    ''' source and the user interface.
    ''' </summary>
    ''' <param name="tn"></param>
    ''' <param name="level"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub changeMetadataValue(ByVal tn As TreeNode, ByVal level As AnsiMetaDataObject.Level, ByVal value As String)
        Dim amdc As AnsiMetaDataObjectMapping = CType(tn.Tag, AnsiMetaDataObjectMapping)
        ' The level is fixed for the whole recursion, so descendants keep their parent's value at
        ' that level. Their own lower levels are left as they are.
        amdc.Target.Item(level) = value
        tn.Text = Me.amdMappingTreeviewText(amdc)
        For Each tn2 As TreeNode In tn.Nodes
            Me.changeMetadataValue(tn2, level, value)
        Next
    End Sub

    Private MustInherit Class ComboListItem(Of T)
        Public Payload As T
        Public Sub New(ByVal payload As T)
            Me.Payload = payload
        End Sub

    End Class


End Class
