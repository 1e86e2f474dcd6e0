''' <summary>
''' A form for editing a rule tree discovery model, opened either from a repository handle or from
''' an existing model. On load it builds a data view controller from the model's source object and
''' rule tree and docks a spline editor over them. Both of the editor's change events set
''' HasChanges, which only a successful save clears and which FormClosing checks before letting the
''' form close. Its visual state is saved and restored through a memento keyed by the model's
''' identifier.
''' </summary>
Public Class RuleTreeExplorerSplineForm
    Implements IVisualPropertyMemento

    Dim _rep As Repository
    Dim _initHand As RepositoryObjectHandle
    ''' <summary>
    ''' Created here so the handle constructor has an empty model for Load to point at its source;
    ''' the model constructor replaces it.
    ''' </summary>
    Dim _rtd As New RuleTreeDiscoveryModelRepositoryObject
    Dim DataViewCache As RuleTreeDataViewController
    Dim RuleTreeEditor As RuleTreeSplineEditorUserControl
    ''' <summary>
    ''' Set by either editor event and cleared only after Persist returns without throwing.
    ''' </summary>
    Public HasChanges As Boolean
    Dim PropertiesFormMememto As ControlVisualPropertyMemento

    Public Sub New(ByVal rep As Repository, ByVal initHand As RepositoryObjectHandle)
        InitializeComponent()
        _rep = rep
        _initHand = initHand
        AddHandler Me.Load, AddressOf RuleTreeSplineExplorerForm_Load
    End Sub
    ''' <summary>
    ''' Leaves _initHand Nothing, so Load keeps this model's own source handle and description.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal rtd As RuleTreeDiscoveryModelRepositoryObject)
        InitializeComponent()
        _rep = rep
        _rtd = rtd
        AddHandler Me.Load, AddressOf RuleTreeSplineExplorerForm_Load
    End Sub

    ''' <summary>
    ''' Wired by the constructors. The handle constructor points the empty model at its source and
    ''' names it after its tree. The editor fills the area below the toolbar, works over the
    ''' source's rows, and any edit it reports marks the model as changed.
    ''' </summary>
    Private Sub RuleTreeSplineExplorerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _initHand IsNot Nothing Then
                _rtd.SourceHandle = _initHand
                _rtd.Description = _rtd.RuleTree.Description
            End If
            _rtd.Repository = _rep
            ' SourceObject and RuleTree are read only after the source handle and repository have
            ' been set on the model.
            DataViewCache = New RuleTreeDataViewController(_rtd.SourceObject, _rtd.RuleTree)
            RuleTreeEditor = New RuleTreeSplineEditorUserControl(_rtd.RuleTree, DataViewCache)
            RuleTreeEditor.Dock = DockStyle.Fill
            Controls.Add(RuleTreeEditor)
            RuleTreeEditor.BringToFront()
            ' The editor raises two Changed events with different argument types, and each binds
            ' to the matching SomethingChanged overload.
            AddHandler DirectCast(RuleTreeEditor, IRuleTreeRuleEditor).Changed, AddressOf SomethingChanged
            AddHandler DirectCast(RuleTreeEditor, IRuleTreeRuleCollectionEditor).Changed, AddressOf SomethingChanged
            DescToolStripItem.Object = _rtd
            ToolStripHelper.ManageExpandingToolStripItem(DescToolStripItem)
            populateForm()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves, Cancel keeps the form open, No closes and drops the edits. A save that fails
    ''' keeps the form open with its edits; any other error is ignored so closing is not blocked.
    ''' </summary>
    Private Sub RuleTreeExplorerSplineForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If HasChanges Then
                Dim ans As MsgBoxResult = MessageBoxes.SaveChangesYNC(_rtd.Description)
                If ans = MsgBoxResult.Yes Then
                    saveChanges()
                    ' saveChanges swallows errors and leaves HasChanges True, so a failed Persist
                    ' cancels the close.
                    e.Cancel = HasChanges
                ElseIf ans = MsgBoxResult.Cancel Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RuleTreeExplorerSplineForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' If Load failed before the editor was created, RuleTreeEditor is Nothing and the
            ' resulting exception is swallowed.
            RuleTreeEditor.ContainingFormClosed()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub SomethingChanged(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
        HasChanges = True
    End Sub

    Private Sub SomethingChanged(ByVal sender As Object, ByVal rules As RuleTreeRuleCollection)
        HasChanges = True
    End Sub

    Private Sub populateForm()
        Try
            SetControlDesc()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetControlDesc()
        Text = _rtd.Description
    End Sub

    Private Sub saveChanges()
        Try
            ' If Persist throws, the next line is skipped, so the edits still count as unsaved.
            _rtd.Persist()
            HasChanges = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        saveChanges()
    End Sub

    Private Sub DescToolStripItem_DescriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs) Handles DescToolStripItem.DescriptionChanged
        Try
            ' At design time the handler returns before touching the model.
            If Me.DesignMode Then Exit Sub
            ' Keeps the tree's description, the model's description and the window title in step.
            _rtd.RuleTree.Description = _rtd.Description
            SetControlDesc()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CreateXMToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateXMToolStripButton.Click
        Try
            ' The mapping command gets DeepClone's result, not the tree the editor is holding, and
            ' the new form shares this form's MDI parent.
            Dim rtWhere As RuleTree = _rtd.RuleTree.DeepClone
            Dim dsrc As New DataSourceRuleTreeCommand(rtWhere)
            Dim d As New RepositoryObjectMappingForm(_rep, dsrc)
            d.MdiParent = MdiParent
            d.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ShowSourceToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowSourceToolStripButton.Click
        Try
            EditorFormFactory.OpenDefaultEditor(_rtd.SourceObject)
        Catch ex As Exception
        End Try
    End Sub

    Public Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            ' Get builds a new memento on each read. Set converts the SetMemento implicitly, so
            ' any other memento type fails the cast.
            Return New RuleTreeExplorerSplineFormMemento(Me, _rtd.Identifier)
        End Get
        Set(ByVal value As SetMemento)
            Dim m As RuleTreeExplorerSplineFormMemento = value
            m.SetState(Me)

        End Set
    End Property

    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements IVisualPropertyMemento.StateChanging
End Class

''' <summary>
''' Memento for this form. The key combines a fixed prefix with the model identifier, so an id of
''' "42" gives "RuleTreeExplorerSplineForm/42" and each model's form keeps its own saved state.
''' </summary>
Public Class RuleTreeExplorerSplineFormMemento
    Inherits ControlVisualPropertyMemento
    Public Sub New()
    End Sub

    Public Sub New(ByVal c As RuleTreeExplorerSplineForm, ByVal id As String)
        MyBase.New(c, "RuleTreeExplorerSplineForm/" & id)
    End Sub
End Class
