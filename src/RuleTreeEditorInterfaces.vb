' The contracts between the rule tree editors and the controls that host them.

Public Interface IRuleTreeRuleEditor
    Event Changed(ByVal sender As Object, ByVal e As RuleTreeRuleEditorChangedArgs)
End Interface

''' <summary>
''' Inherits IRuleTreeRuleEditor, so an implementer raises both Changed and Deleted, each with
''' RuleTreeRuleEditorChangedArgs.
''' </summary>
Public Interface IRuleTreeRuleDeletingEditor : Inherits IRuleTreeRuleEditor
    Event Deleted(ByVal sender As Object, ByVal args As RuleTreeRuleEditorChangedArgs)
End Interface

Public Interface IRuleTreeRuleCollectionEditor
    ''' <summary>
    ''' Hands listeners the whole RuleTreeRuleCollection itself rather than an args object.
    ''' </summary>
    Event Changed(ByVal sender As Object, ByVal rules As RuleTreeRuleCollection)
End Interface

Public Interface IRuleTreeConditionEditor
    Event Changed(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs)
    ''' <summary>
    ''' Shares RuleTreeConditionEditorEventArgs with Changed, so one args type serves both events.
    ''' </summary>
    Event Delete(ByVal sender As Object, ByVal e As RuleTreeConditionEditorEventArgs)
End Interface

Public Interface IRuleTreeRuleRefresh
    Sub Refresh(ByVal dt As DataTable)
End Interface

Public Interface INormalisedRuleTreeDataAggregate
    Function IsNormalised() As Boolean
End Interface

''' <summary>
''' Right is 0 and Down is 1, by declaration order.
''' </summary>
Public Enum LayoutFlowDirection
    Right
    Down
End Enum
