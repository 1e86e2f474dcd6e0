Imports System.Diagnostics.Debug

Partial Public Class RuleTreeNewRuleUserControl
    Implements IRuleTreeRuleEditor, IRuleTreeRuleCollectionEditor

#Region " Declarations and Properties "

    Private RuleRule As RuleTreeRule
    Private RuleTree As RuleTree
    Private RuleRules As RuleTreeRuleCollection
    Private RuleDataAggregates As RuleTreeDataAggregateCollection
    Private RuleConditions As RuleTreeConditionCollection
    Private RuleIdentifier As String
    Private DataViewCache As RuleTreeDataViewController
    ''' <summary>
    ''' Defaults to True, matching the check box's designer state.
    ''' </summary>
    Private AddToChildren As Boolean = True

    Public NewRules As RuleTreeRuleCollection

    Public Event Complete(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Event IRuleTreeRuleEditorChanged(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

    Private Event IRuleTreeRuleCollectionEditorChanged(ByVal sender As Object, ByVal rules As RuleTreeRuleCollection) Implements IRuleTreeRuleCollectionEditor.Changed

    Public Event EditRuleRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

#End Region

    ''' <summary>
    '''  Initialise this empty instance.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    '''  Initialise as editor for the given rule
    ''' </summary>
    Public Sub New(ByVal dvCache As RuleTreeDataViewController, ByVal rule As RuleTreeRule)

        Me.New()

        DataViewCache = dvCache
        RuleRule = rule
        RuleRules = rule.Rules
        RuleTree = rule.RuleTree
        RuleIdentifier = rule.Identifier
        RuleDataAggregates = rule.DataAggregates
        Dim conditionalRule As RuleTreeConditionalRule = TryCast(rule, RuleTreeConditionalRule)
        If conditionalRule IsNot Nothing Then
            RuleConditions = conditionalRule.Conditions
        End If

    End Sub

    ''' <summary>
    '''  Initialise as editor for the given rule tree.
    ''' </summary>
    Public Sub New(ByVal dvCache As RuleTreeDataViewController, ByVal tree As RuleTree)

        Me.New()

        DataViewCache = dvCache
        RuleRules = tree.Rules
        RuleTree = tree
        RuleIdentifier = tree.Identifier
        RuleDataAggregates = tree.DataAggregates

    End Sub

    ''' <summary>
    '''  Initialise as editor for the given conditional rule.
    ''' </summary>
    Public Sub New(ByVal dvCache As RuleTreeDataViewController, ByVal rule As RuleTreeConditionalRule, ByVal addAsRules As Boolean)

        Me.New(dvCache, CType(rule, RuleTreeRule))
        ' This is read in populateForm during Load, so it must be set before the control is shown.
        AddToChildren = addAsRules ' set by parent for multiple columns

    End Sub

    Private Sub RuleTreeNewRuleUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' set the maximum and minimum control size to equal its initial size
        MinimumSize = Size
        MaximumSize = Size

        populateForm()
        ListBoxHelper.AddSelectAddKeyboardHandler(DataColumnsListBox)
        ' select the first item in the list
        If DataColumnsListBox.Items.Count > 0 Then
            DataColumnsListBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The host form's AutoScale runs after Load (under Mono, whose font is wider than the
    ''' designer's, it widens the form by 1.28), so the size fixed there is scaled with the control.
    ''' </summary>
    Protected Overrides Sub ScaleCore(ByVal dx As Single, ByVal dy As Single)
        MinimumSize = Nothing
        MaximumSize = Nothing
        MyBase.ScaleCore(dx, dy)
        MinimumSize = Size
        MaximumSize = Size
    End Sub

    Private Sub populateForm()

        ' Errors are swallowed, so a missing DataViewCache or table just leaves the column list
        ' empty.
        Try
            ' At tree level there is no parent view. Count(*) becomes the default only when the
            ' tree has no aggregates to inherit.
            If RuleRule Is Nothing Then
                UseViewRadioButton.Enabled = False 'no view, so can only add to the data table
                UseTableRadioButton.Checked = True
                If RuleDataAggregates.Count = 0 Then
                    AggCountRadioButton.Checked = True
                End If
            End If

            AddToChildrenCheckBox.Checked = AddToChildren
            ' Only a conditional rule can take new conditions. Otherwise the box stays disabled
            ' and each item becomes a child rule.
            AddToChildrenCheckBox.Enabled = RuleConditions IsNot Nothing

            For Each dc As System.Data.DataColumn In DataViewCache.DataTable.Columns
                DataColumnsListBox.Items.Add(dc.ColumnName)
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub IsAddAsSeperateRulesCheckBoxAllowed()
        ' Separate child rules are only offered for list-of-values rules that are added as
        ' children.
        AddAsSeperateRulesCheckBox.Enabled = AddToChildrenCheckBox.Checked AndAlso LOVRuleRadioButton.Checked
    End Sub

    Private Sub AddRuleTypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRuleTypeButton.Click
        Dim anyRuleAdded As Boolean
        Dim anyConditionAdded As Boolean
        ' Any exception stops the rest of the selected columns, but rules and conditions already
        ' added stay in the collections, and no Changed event is raised for them.
        Try
            ' set up a list to hold each new rule that was created as a result of a new condition
            Dim newConditionalRules As New List(Of RuleTreeRule)()

            For Each fc As String In DataColumnsListBox.SelectedItems
                Dim filterColumn As System.Data.DataColumn = DataViewCache.DataTable.Columns(fc)

                ' Nothing when editing the tree itself or when "All source values" is chosen, so
                ' no parent view is passed to the factory.
                Dim view As System.Data.DataView _
                    = If(UseViewRadioButton.Checked AndAlso RuleRule IsNot Nothing, DataViewCache.GetDataView(RuleRule), Nothing)

                ' AddAsSeperateRulesCheckBox can stay checked while disabled, so both enabling
                ' conditions are tested again here to ignore a stale tick.
                If (AddToChildrenCheckBox.Checked AndAlso LOVRuleRadioButton.Checked) And AddAsSeperateRulesCheckBox.Checked Then
                    ' each condition becomes a separate child rule
                    Dim newRuleNodes As RuleTreeRuleCollection = RuleTreeRuleFactory.BuildSegmentedRuleTreeCondition(view, filterColumn)

                    For Each ruleNode As RuleTreeRule In newRuleNodes
                        If AggCountRadioButton.Checked Then
                            ruleNode.DataAggregates.Add(New RuleTreeDataRowCountAggregate)
                        ElseIf AggInheritRadioButton.Checked Then
                            ' create clone of existing aggregates
                            ruleNode.DataAggregates = RuleDataAggregates.DeepClone
                        End If
                        ' Segmented rules are never queued for editing, so EditRuleRequested is
                        ' not raised for them.
                        RuleRules.Add(ruleNode)
                        anyRuleAdded = True
                    Next
                Else

                    Dim addToLastRule As Boolean = True

                    Dim condition As RuleTreeCondition = Nothing

                    If DefaultRuleRadioButton.Checked Then
                        condition = RuleTreeRuleFactory.BuildDefaultRuleTreeCondition(view, filterColumn)

                    ElseIf ScalarRuleRadioButton.Checked Then
                        condition = RuleTreeRuleFactory.BuildScalarRuleTreeConditions(view, filterColumn)

                    ElseIf LOVRuleRadioButton.Checked Then
                        condition = RuleTreeRuleFactory.BuildInListRuleTreeCondition(view, filterColumn)

                    ElseIf NullRadioButton.Checked OrElse NotNullRadioButton.Checked Then
                        ' The flag is True for Null and False for Not Null.
                        condition = New RuleTreeNullCondition(DataTableSqlDialect.MetaDataObject(filterColumn), NullRadioButton.Checked)
                        ' Null and not-null conditions need no further editing, so their rules are
                        ' not queued.
                        addToLastRule = False
                    End If

                    If condition IsNot Nothing Then
                        ' RuleConditions is Nothing for the tree or a non-conditional rule, so
                        ' those always get new child rules, whatever the check box says.
                        If Not AddToChildrenCheckBox.Checked AndAlso (RuleConditions IsNot Nothing) Then
                            ' add as condition to existing rule
                            RuleConditions.Add(condition)
                            anyConditionAdded = True
                            ' Several columns can add conditions to the same existing rule, so it
                            ' is queued for editing only once.
                            If addToLastRule And Not newConditionalRules.Contains(RuleRule) Then
                                newConditionalRules.Add(RuleRule)
                            End If

                        Else
                            ' add the condition as a child rule
                            Dim newRule As New RuleTreeConditionalRule(condition.Description, condition)

                            If AggCountRadioButton.Checked Then
                                ' add a count aggregate
                                newRule.DataAggregates.Add(New RuleTreeDataRowCountAggregate)

                            ElseIf AggInheritRadioButton.Checked Then
                                ' create clone of existing aggregates
                                newRule.DataAggregates = RuleDataAggregates.DeepClone
                            End If

                            RuleRules.Add(newRule)
                            If addToLastRule Then
                                newConditionalRules.Add(newRule)
                            End If
                            anyRuleAdded = True
                        End If
                    End If
                End If
            Next

            If anyRuleAdded Then
                ' raise changed event so that changes can be saved, then the rules will have ids
                RaiseEvent IRuleTreeRuleCollectionEditorChanged(Me, RuleRules)
            End If

            If anyConditionAdded Then
                ' raise changed event so that changes can be saved, then the conditions will have ids
                RaiseEvent IRuleTreeRuleEditorChanged(Me, New RuleTreeRuleEditorChangedArgs(RuleRule, True))
            End If

            ' This runs after both Changed events, so each rule opened for editing has already
            ' gone through the save those events ask for.
            If newConditionalRules.Count > 0 Then
                ' now ask for each new conditional rules to be edited
                For Each rule As RuleTreeRule In newConditionalRules
                    ' A failing handler for one rule does not stop the edit requests for the rest.
                    Try
                        RaiseEvent EditRuleRequested(Me, rule)

                    Catch ex As Exception
                    End Try
                Next
            End If

        Catch ex As Exception

        Finally
            ' Raised in Finally so the host always hears that the panel is done, even when an
            ' exception was swallowed.
            RaiseEvent Complete(Me, RuleRule)

        End Try
    End Sub

    ''' <summary>
    ''' The column list's menu picks the rule type (Default, List of values or Scalar range) and
    ''' then adds the selected columns exactly as the Add button does.
    ''' </summary>
    Private Sub NewFilterMenuItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles NewDefaultFilterMenuItem.Click, NewValuesFilterMenuItem.Click, NewRangeFilterMenuItem.Click
        DefaultRuleRadioButton.Checked = sender Is NewDefaultFilterMenuItem
        LOVRuleRadioButton.Checked = sender Is NewValuesFilterMenuItem
        ScalarRuleRadioButton.Checked = sender Is NewRangeFilterMenuItem
        AddRuleTypeButton_Click(sender, e)
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelRuleTypeButton.Click
        RaiseEvent Complete(Me, RuleRule)
    End Sub

    Private Sub AddToChildrenCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToChildrenCheckBox.CheckedChanged
        Try
            ' Aggregates only apply to new child rules. Conditions added to an existing rule do
            ' not use them.
            RuleAggregatesGroupBox.Enabled = AddToChildrenCheckBox.Checked
            IsAddAsSeperateRulesCheckBoxAllowed()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub RuleTypeRadioButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles DefaultRuleRadioButton.CheckedChanged, LOVRuleRadioButton.CheckedChanged, ScalarRuleRadioButton.CheckedChanged
        IsAddAsSeperateRulesCheckBoxAllowed()
    End Sub

End Class
