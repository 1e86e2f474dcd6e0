''' <summary>
''' Edits a single null condition of a rule. The constructor stores the owning rule and condition.
''' Load copies the condition's IncludeNull flag into the check box, shows its column name, then
''' sets _loaded. Ticking or clearing the box writes back to the condition and raises Changed, but
''' only once loading has finished, so the initial fill reports no change. The delete label raises
''' Delete with the same rule and condition and leaves the removal to whoever handles it.
''' </summary>
Public Class RuleTreeNullConditionUserControl
    Implements IRuleTreeConditionEditor

    ' Local declarations
    Private _rule As RuleTreeRule
    Private _ruleCondition As RuleTreeNullCondition
    ''' <summary>
    ''' False until Load ends. Load's Finally sets it even when loading failed. raiseChangeEvent
    ''' checks it so that setting the check box during populate raises no Changed.
    ''' </summary>
    Private _loaded As Boolean

    ' Events
    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Changed
    Public Event Delete(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Delete

    ''' <summary>
    ''' This constructor leaves _rule and _ruleCondition as Nothing. Load then throws inside its
    ''' Try, so the box and label stay at their designer values.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal rule As RuleTreeRule, ByVal ruleCondition As RuleTreeNullCondition)
        Me.New()
        ' Add any initialization after the InitializeComponent() call.
        _rule = rule
        _ruleCondition = ruleCondition

    End Sub

    Private Sub RuleTreeNullConditionUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            populate()
            ColumnNameLabel.Text = _ruleCondition.ValueExpression.Column
        Catch ex As Exception
        Finally
            _loaded = True
        End Try
    End Sub

    Private Sub populate()
        Try
            IncludeNullCheckBox.Checked = _ruleCondition.IncludeNull
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handle clicking the include null check box
    ''' </summary>
    Private Sub IncludeNullCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncludeNullCheckBox.CheckedChanged
        Try
            ' This handler also runs when populate sets the box during Load. That write-back
            ' stores the value just read, and its Changed is held back because _loaded is still
            ' False.
            _ruleCondition.IncludeNull = Me.IncludeNullCheckBox.Checked
            raiseChangeEvent()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub raiseChangeEvent()
        ' Raise the event
        If _loaded Then
            RaiseEvent Changed(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
        End If
    End Sub

    Private Sub DeleteLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteLabel.Click
        RaiseEvent Delete(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
    End Sub

End Class
