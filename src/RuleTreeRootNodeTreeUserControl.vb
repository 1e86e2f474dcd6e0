' Hosts the root of a rule tree. The constructor keeps the tree and its source object. Load builds
' a RuleTreeRootNodeUserControl from them, docks it to fill this control and adds it. Any
' exception while building it is swallowed, which leaves this control empty.
Imports System.Windows.Forms

Public Class RuleTreeRootNodeTreeUserControl
    Inherits UserControl
    Implements IRuleTreeRuleCollectionEditor

    ' Private declarations
    Private RuleTree As RuleTree
    Private _sourceObject As RepositoryObject

    ' Events
    Public Event Changed(ByVal sender As Object, ByVal rules As RuleTreeRuleCollection) Implements IRuleTreeRuleCollectionEditor.Changed

    Public Sub New(ByVal rt As RuleTree, ByVal sourceObject As RepositoryObject)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RuleTree = rt
        _sourceObject = sourceObject

    End Sub

    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click

    End Sub

    Private Sub RuleTreeRootNodeTreeUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim rootNode As New RuleTreeRootNodeUserControl(Me.RuleTree, _sourceObject)
            rootNode.Dock = DockStyle.Fill
            Me.Controls.Add(rootNode)
            ' The control added last sits at the back of the z-order, so this brings the filled
            ' child in front of any controls created by InitializeComponent.
            rootNode.BringToFront()
        Catch ex As Exception

        End Try
    End Sub
End Class
