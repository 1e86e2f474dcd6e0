' A WinForms editor for one conditional rule: text boxes edit the rule's description and export
' classification, and each condition gets a tab page hosting an editor control chosen by the
' condition's type. Text edits write straight into the rule and raise Changed with rebuild False.
' Condition editors' Changed and Delete events come back through bubbleChangeEvent and go out as
' Changed with rebuild True. Adding a condition is handed to listeners through
' AddRuleConditionRequested. When Refresh later repopulates and the condition count has changed,
' the last tab is selected.
Imports System.ComponentModel


Public Class RuleTreeConditionalRuleUserControl
    Implements IRuleTreeRuleEditor

    Private _rule As RuleTreeConditionalRule
    Private _loaded As Boolean

    ''' <summary>
    ''' Condition count captured when Add is clicked; -1 means no add is pending. populate compares
    ''' against it once and then resets it.
    ''' </summary>
    Private AddingPreCount As Integer = -1

    Public Sub New(ByVal rule As RuleTreeConditionalRule)
        Me.InitializeComponent()
        _rule = rule
    End Sub

    Private Sub RuleTreeConditionalRuleUserControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            populate()
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' ItWasMe is True only while this control is raising Changed, so a listener that calls
        ' Refresh from its handler does not tear down the tab pages and editors in the middle of
        ' that raise.
        If Not ItWasMe Then populate()
    End Sub

    Public Overloads Sub Refresh(ByVal navigateToLastTab As Boolean)
        Try
            Refresh()
            If navigateToLastTab Then Me.ConditionsTabControl.SelectedIndex = Me.ConditionsTabControl.TabCount - 1
        Catch ex As Exception

        End Try
    End Sub


    Private Sub populate()
        Try
            ' While False, RaiseIRuleTreeRuleEditorChanged raises nothing, so the TextChanged
            ' events caused by filling the text boxes are not reported as edits.
            _loaded = False
            Me.DescriptionTextBox.Text = _rule.Description
            Me.ClassificationTextBox.Text = _rule.ExportClassificationDescription


            ' Pages are disposed as well as removed, because each one owns an editor control
            ' created in buildRuleTabPage.
            Do While Me.ConditionsTabControl.TabPages.Count > 0
                Dim oldPage As TabPage = Me.ConditionsTabControl.TabPages(Me.ConditionsTabControl.TabPages.Count - 1)
                Me.ConditionsTabControl.TabPages.Remove(oldPage)
                oldPage.Dispose()
            Loop
            If TypeOf _rule Is RuleTreeConditionalRule Then
                buildRuleTabPage(_rule)
            End If

            ' Example: Add clicked with 2 conditions sets AddingPreCount to 2; if the rule now has
            ' 3, the last tab, holding the new condition, is selected. If it still has 2, the
            ' selection is left as it is.
            If AddingPreCount >= 0 AndAlso _rule.Conditions.Count <> AddingPreCount Then
                Me.ConditionsTabControl.SelectedIndex = Me.ConditionsTabControl.TabCount - 1
            End If
            AddingPreCount = -1


        Catch ex As Exception
        Finally
            _loaded = True
        End Try
    End Sub


    Private Sub buildRuleTabPage(ByVal rule As RuleTreeConditionalRule)
        Dim tp As TabPage
        Dim ctl As UserControl

        Try

            ' A condition of an unknown type is logged and ends the loop, so only the tabs built
            ' before it are shown.
            For Each condition As RuleTreeCondition In rule.Conditions

                If TypeOf condition Is RuleTreeInListCondition Then
                    ctl = New RuleTreeInListConditionUserControl(rule, CType(condition, RuleTreeInListCondition))
                ElseIf TypeOf condition Is RuleTreeScalarRangeCondition Then
                    ctl = New RuleTreeScalarRangeConditionUserControl(rule, CType(condition, RuleTreeScalarRangeCondition))
                ElseIf TypeOf condition Is RuleTreeNullCondition Then
                    ctl = New RuleTreeNullConditionUserControl(rule, CType(condition, RuleTreeNullCondition))
                Else
                    TraceLog.LogError("Unknown rule condition type " & condition.GetType.Name)
                    Return
                End If

                If TypeOf ctl Is IRuleTreeConditionEditor Then
                    AddHandler CType(ctl, IRuleTreeConditionEditor).Changed, AddressOf Me.bubbleChangeEvent
                    AddHandler CType(ctl, IRuleTreeConditionEditor).Delete, AddressOf Me.conditionDeletedEvent

                End If
                tp = New System.Windows.Forms.TabPage(condition.Description)
                ' The Tag keeps the condition so conditionDeletedEvent can find this page by
                ' reference.
                tp.Tag = condition
                tp.Controls.Add(ctl)
                ctl.Dock = DockStyle.Fill
                Me.ConditionsTabControl.TabPages.Add(tp)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Sub conditionDeletedEvent(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs)
        Try
            For ptr As Int32 = 0 To Me.ConditionsTabControl.TabPages.Count - 1
                ' Matches by reference identity and removes only the first matching page. The
                ' condition is then removed from the rule, and the change is bubbled with rebuild
                ' True.
                If Me.ConditionsTabControl.TabPages(ptr).Tag Is e.RuleTreeCondition Then
                    Me.ConditionsTabControl.TabPages.RemoveAt(ptr)
                    Exit For
                End If
            Next
            _rule.Conditions.Remove(e.RuleTreeCondition)
            bubbleChangeEvent(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        Try
            Dim value As String = Me.DescriptionTextBox.Text.Trim
            ' Blank or unchanged trimmed text is ignored, so clearing the box never blanks the
            ' stored description.
            If value <> "" AndAlso value <> _rule.Description Then
                _rule.Description = value
                RaiseIRuleTreeRuleEditorChanged(False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Event AddRuleConditionRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub AddLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddLabel.Click
        Try

            ' Snapshot taken before the request is raised, so populate can tell whether a listener
            ' added a condition.
            AddingPreCount = _rule.Conditions.Count

            RaiseEvent AddRuleConditionRequested(Me, _rule)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClassificationTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClassificationTextBox.TextChanged
        Try
            Dim value As String = Me.ClassificationTextBox.Text.Trim
            If value <> "" AndAlso value <> _rule.ExportClassificationDescription Then
                _rule.ExportClassificationDescription = value
                RaiseIRuleTreeRuleEditorChanged(False)
            End If


        Catch ex As Exception
        End Try
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

    Private ItWasMe As Boolean
    Public Sub bubbleChangeEvent(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs)
        ' The condition editor's own sender is passed on unchanged, and rebuild is True.
        If _loaded Then RaiseIRuleTreeRuleEditorChanged(sender, True)
    End Sub

    Private Sub RaiseIRuleTreeRuleEditorChanged(ByVal rebuild As Boolean)
        RaiseIRuleTreeRuleEditorChanged(Me, rebuild)
    End Sub

    Private Sub RaiseIRuleTreeRuleEditorChanged(ByVal sender As Object, ByVal rebuild As Boolean)
        Try
            ' The Finally block clears the flag even if a handler throws, so later Refresh calls
            ' can repopulate again.
            ItWasMe = True
            If _loaded Then RaiseEvent Changed(sender, New RuleTreeRuleEditorChangedArgs(_rule, rebuild))
        Catch ex As Exception
        Finally
            ItWasMe = False
        End Try
    End Sub


End Class
