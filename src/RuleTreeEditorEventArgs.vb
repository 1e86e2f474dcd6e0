''' <summary>
''' Two argument holders carry editor event data in public fields, one pairing a rule with a
''' condition, the other a rule with a rebuild flag.
''' </summary>
Public Class RuleTreeConditionEditorEventArgs
	Public Rule As RuleTreeRule

	''' <summary>
	''' Brackets let the field share its type's name.
	''' </summary>
	Public [RuleTreeCondition] As RuleTreeCondition
	Public Sub New(ByVal rule As RuleTreeRule, ByVal cond As RuleTreeCondition)
		Me.Rule = rule
		Me.RuleTreeCondition = cond
	End Sub
End Class

Public Class RuleTreeRuleEditorChangedArgs
	Public Rule As RuleTreeRule
	Public RebuildViews As Boolean
	''' <summary>
	''' Stores both values as given, so a null rule passes through unchecked.
	''' </summary>
	Public Sub New(ByVal rule As RuleTreeRule, ByVal rebuildViews As Boolean)
		Me.Rule = rule
		Me.RebuildViews = rebuildViews
	End Sub
End Class
