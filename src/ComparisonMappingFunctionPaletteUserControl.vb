''' <summary>
''' Fills the palette tree when the control loads. buildPalette creates one instance each of
''' DataRowToLowerItemMapping, DataRowToUpperItemMapping and DataRowTrimItemMapping, and adds one
''' root node per mapping that shows its Description and carries the mapping object. The tree is
''' then docked to fill the control.
''' </summary>
<System.Obsolete()> _
Public Class ComparisonMappingFunctionPaletteUserControl

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles PaletteTreeView.AfterSelect

    End Sub

    Private Sub ComparisonMappingFunctionPaletteUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.buildPalette()
        PaletteTreeView.Dock = DockStyle.Fill
    End Sub

    Private Sub buildPalette()
        ' If creating or adding a node throws, the remaining mappings are skipped and the
        ' exception is dropped, but Finally still calls EndUpdate so the tree repaints.
        Try
            PaletteTreeView.BeginUpdate()

            Dim cmf As DataRowItemMapping

            cmf = New DataRowToLowerItemMapping
            addTreenode(cmf)

            cmf = New DataRowToUpperItemMapping
            addTreenode(cmf)

            cmf = New DataRowTrimItemMapping
            addTreenode(cmf)

        Catch ex As Exception
            ' do nothing
        Finally
            PaletteTreeView.EndUpdate()
        End Try

    End Sub

    Private Sub addTreenode(ByVal cmf As DataRowItemMapping)
        addTreenode(PaletteTreeView.Nodes, cmf)
    End Sub

    Private Sub addTreenode(ByVal tnc As TreeNodeCollection, ByVal cmf As DataRowItemMapping)
        tnc.Add(TreeViewHelper.CreateTreeNode(cmf.Description, cmf, 1))
    End Sub

End Class
