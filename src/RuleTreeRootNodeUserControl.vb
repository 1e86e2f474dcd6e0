' Shows the descriptions of a rule tree and of its source object in two text boxes, and opens the
' source object's default editor from a button. populate runs on Load and again on every Refresh,
' so calling Refresh re-reads both descriptions.
Imports System.Windows.Forms

Public Class RuleTreeRootNodeUserControl
    Inherits UserControl

    Private _ruleTree As RuleTree
    Private _sourceObject As RepositoryObject
    ''' <summary>
    ''' populate clears this while it writes the boxes and sets it again in Finally; only populate
    ''' touches it here.
    ''' </summary>
    Private _loaded As Boolean

    Public Sub New(ByVal ruletree As RuleTree, ByVal sourceObject As RepositoryObject)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me._ruleTree = ruletree
        Me._sourceObject = sourceObject
    End Sub

    Private Sub RuleTreeRootNodeUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            populate()
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' The base Refresh repaints first, then the text is reloaded. If the tree is Nothing, the
        ' exception is caught and the source description is not updated.
        populate()
    End Sub

    Private Sub populate()

        Try
            _loaded = False
            DescriptionTextBox.Text = Me._ruleTree.Description
            SourceObjectDescTextBox.Text = _sourceObject.Description
        Catch ex As Exception
        Finally
            _loaded = True
        End Try

    End Sub

    Private Sub SourceObjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceObjectButton.Click
        Try
            EditorFormFactory.OpenDefaultEditor(_sourceObject)
        Catch ex As Exception
            ' Unlike Load, errors here are not silent: they are shown in a message box owned by
            ' this control.
            MessageBox.Show(Me, ex.Message, "Open Editor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
