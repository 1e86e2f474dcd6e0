''' <summary>
''' Edits one scalar range condition of a rule: the condition object passed to the constructor is
''' changed in place as the user types, and each accepted edit raises Changed with the rule and
''' condition. On load, the runtime type of RangeMin decides whether the date pickers or the text
''' boxes are shown. The _loaded flag stays False while the controls are being filled, so the change
''' handlers ignore the events that this filling fires. Clicking the delete label only raises Delete
''' and leaves removal to whoever handles it.
''' </summary>
Public Class RuleTreeScalarRangeConditionUserControl
    Implements IRuleTreeConditionEditor

    Private _rule As RuleTreeRule
    Private _ruleCondition As RuleTreeScalarRangeCondition
    Private _loaded As Boolean
    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Changed
    Public Event Delete(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Delete


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal rule As RuleTreeRule, ByVal ruleCondition As RuleTreeScalarRangeCondition)

        ' Runs InitializeComponent first, so the child controls exist before any Load handler
        ' reads them.
        Me.New()

        _rule = rule
        _ruleCondition = ruleCondition
    End Sub

    Private Sub RuleTreeScalarRangeConditionUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PopulateControls()

            ' A column X whose RangeMin is an Int32 shows "X Int32".
            Me.ColumnNameLabel.Text = _ruleCondition.ValueExpression.Column & " " & _ruleCondition.RangeMin.GetType.Name

        Catch ex As Exception
        Finally
            ' Set in Finally, so the handlers become active even if filling the controls failed.
            _loaded = True
        End Try


    End Sub

    Private Sub PopulateControls()


        ' The date panel takes the string panel's place and size, so both kinds of editor sit in
        ' the same spot.
        If TypeOf (_ruleCondition.RangeMin) Is Date Then

            Me.DatePanel.Location = Me.StringPanel.Location
            Me.DatePanel.Size = Me.StringPanel.Size
            Me.StringPanel.Visible = False

            ValueMinDateTimePicker.Value = _ruleCondition.ValueMin
            ValueMaxDateTimePicker.Value = _ruleCondition.ValueMax
        Else
            Me.DatePanel.Visible = False
            ValueMinTextBox.Text = _ruleCondition.ValueMin.ToString
            ValueMaxTextBox.Text = _ruleCondition.ValueMax.ToString
        End If

        ' The tooltips show the allowed bounds RangeMin and RangeMax, while the boxes hold the
        ' chosen ValueMin and ValueMax.
        Me.ToolTip.SetToolTip(Me.FromLabel, _ruleCondition.RangeMin.ToString)
        Me.ToolTip.SetToolTip(Me.ToLabel, _ruleCondition.RangeMax.ToString)

        IncludeNullCheckBox.Checked = _ruleCondition.IncludeNull
    End Sub

    Private Sub ValueMinTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueMinTextBox.TextChanged
        Try
            If _loaded = False Then Exit Sub
            ' The text is converted to RangeMin's runtime type. If RangeMin is an Int32, "12a"
            ' throws, the box turns red, ValueMin keeps its last good value and Changed is not
            ' raised.
            _ruleCondition.ValueMin = Convert.ChangeType(ValueMinTextBox.Text, _ruleCondition.RangeMin.GetType)
            ValueMinTextBox.BackColor = SystemColors.Window
            raiseChangeEvent()
        Catch ex As Exception
            ValueMinTextBox.BackColor = Color.Red
        End Try

    End Sub
    Private Sub ValueMaxTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueMaxTextBox.TextChanged
        Try
            If _loaded = False Then Exit Sub
            ' This mirrors the minimum box, but converts to RangeMax's type.
            _ruleCondition.ValueMax = Convert.ChangeType(ValueMaxTextBox.Text, _ruleCondition.RangeMax.GetType)
            ValueMaxTextBox.BackColor = SystemColors.Window
            raiseChangeEvent()
        Catch ex As Exception
            ValueMaxTextBox.BackColor = Color.Red
        End Try

    End Sub

    Private Sub ValueMinDateTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueMinDateTimePicker.ValueChanged
        If _loaded = False Then Exit Sub
        ' No conversion is needed because the picker already yields a Date.
        _ruleCondition.ValueMin = Me.ValueMinDateTimePicker.Value


        raiseChangeEvent()
    End Sub

    Private Sub ValueMaxDateTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueMaxDateTimePicker.ValueChanged
        If _loaded = False Then Exit Sub

        _ruleCondition.ValueMax = Me.ValueMaxDateTimePicker.Value
        raiseChangeEvent()
    End Sub


    ''' <summary>
    ''' This is public, and calls made before loading finishes raise nothing.
    ''' </summary>
    Public Sub raiseChangeEvent()
        If _loaded = True Then
            RaiseEvent Changed(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
        End If

    End Sub

    Private Sub IncludeNullCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncludeNullCheckBox.CheckedChanged
        Try
            If _loaded = False Then Exit Sub
            ' Any exception is swallowed, so a failed assignment leaves no visible sign.
            _ruleCondition.IncludeNull = IncludeNullCheckBox.Checked
            raiseChangeEvent()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DeleteLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteLabel.Click
        ' Unlike the other handlers, this is not gated by _loaded.
        RaiseEvent Delete(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
    End Sub


End Class
