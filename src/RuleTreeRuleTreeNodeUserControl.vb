''' <summary>
''' Hosts the editor for one rule tree rule and shows itself to listeners as that editor. On Load it
''' builds the editor, conditional rules getting their own control and other rules a general one,
''' and fills the control with it. The editor's Changed and AddRuleConditionRequested events are
''' raised again with this control as sender. Its own toolbar raises AddRuleConditionRequested for
''' its rule, and Deleted only after the user confirms; removing the rule is left to the listeners.
''' </summary>
Public Class RuleTreeRuleTreeNodeUserControl
    Implements IRuleTreeRuleDeletingEditor

    Private _rtr As RuleTreeRule

    Public Sub New(ByVal rtr As RuleTreeRule)
        InitializeComponent()
        _rtr = rtr
    End Sub


    Private Sub ToolStripDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDeleteButton.Click
        Try
            ' Nothing is raised on Cancel, or if the dialog throws.
            If MessageBoxes.DeleteRuleAndChildrenOKCancel(_rtr) = MsgBoxResult.Ok Then
                RaiseEvent Deleted(Me, New RuleTreeRuleEditorChangedArgs(_rtr, True))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Event Deleted(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleDeletingEditor.Deleted

    Private Sub RuleTreeRuleTreeNodeUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' If buildRuleEditor returns Nothing after showing its message, the next line throws
            ' and the catch leaves this control without an editor.
            Dim uc As UserControl = buildRuleEditor(_rtr)
            uc.Dock = DockStyle.Fill
            Me.Controls.Add(uc)
            ' In WinForms the front-most control is docked last, so the fill-docked editor takes
            ' only the space the other docked controls leave.
            uc.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    Private Function buildRuleEditor(ByVal rule As RuleTreeRule) As UserControl
        Try

            ' Only the conditional editor can ask for a new condition, so only it gets the add
            ' handler; both kinds report Changed.
            If TypeOf rule Is RuleTreeConditionalRule Then
                Dim uc As New RuleTreeConditionalRuleUserControl(CType(rule, RuleTreeConditionalRule))
                AddHandler CType(uc, IRuleTreeRuleEditor).Changed, AddressOf bubbleChanged
                AddHandler uc.AddRuleConditionRequested, AddressOf bubbleAdd
                Return uc
            Else
                Dim uc As New RuleTreeRuleUserControl(rule)
                AddHandler CType(uc, IRuleTreeRuleEditor).Changed, AddressOf bubbleChanged
                Return uc
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
    End Function

    Public Event AddRuleConditionRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click
        RaiseEvent AddRuleConditionRequested(Me, _rtr)
    End Sub

    ''' <summary>
    ''' The rule comes from the nested editor and is passed on unchanged; only the sender becomes
    ''' this control.
    ''' </summary>
    Private Sub bubbleAdd(ByVal sender As Object, ByVal rule As RuleTreeRule)
        RaiseEvent AddRuleConditionRequested(Me, rule)
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

    Private Sub bubbleChanged(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
        RaiseEvent Changed(Me, args)
    End Sub
End Class
