''' <summary>
''' Keeps an ordered list of child rules with no duplicates, and keeps each child's RuleTree and
''' Parent links in step with the collection's own RuleTree and Rule. Add sets those links on each
''' rule it accepts, and assigning Rule or RuleTree on the collection pushes the new value down to
''' every rule already held. Both links are excluded from binary and XML serialization, so they stay
''' empty after loading until they are set again. Source listing, mapping and deep cloning are
''' handed to each rule in turn.
''' </summary>
<Serializable()> Public Class RuleTreeRuleCollection
	Inherits CollectionBase

	<NonSerialized()> Private _rule As RuleTreeRule
	<NonSerialized()> Private _ruleTree As RuleTree

	Public Sub New()
	End Sub
	Public Sub New(ByVal rule As RuleTreeRule)
		Me.Add(rule)
	End Sub
	Public Shared Function NewOwnedCollection(ByVal parentRule As RuleTreeRule) As RuleTreeRuleCollection
		Dim result As New RuleTreeRuleCollection
		result.Rule = parentRule
		Return result
	End Function

	''' <summary>
	''' Nothing and rules that are already held are ignored; an accepted rule takes this
	''' collection's current RuleTree and Rule as its tree and parent.
	''' </summary>
	Public Sub Add(ByVal value As RuleTreeRule)
		If value IsNot Nothing AndAlso Not List.Contains(value) Then
			List.Add(value)
			value.RuleTree = Me.RuleTree
			value.Parent = Me.Rule
		End If
	End Sub
	Public Sub AddClone(ByVal values As RuleTreeRuleCollection)
		For Each rt As RuleTreeRule In values
			Me.Add(rt.DeepClone)
		Next
	End Sub
	Public Sub AddClone(ByVal value As RuleTreeRule)
		Me.Add(value.DeepClone)
	End Sub

	Public Default Property Item(ByVal index As Integer) As RuleTreeRule
		Get
			Return CType(List.Item(index), RuleTreeRule)
		End Get
		Set(ByVal Value As RuleTreeRule)
			List.Item(index) = Value
		End Set
	End Property

	Public Sub Remove(ByVal value As Object)
		List.Remove(value)
	End Sub

	<System.Xml.Serialization.XmlIgnore()> Public Property Rule() As RuleTreeRule
		Get
			Return _rule
		End Get
		Set(ByVal value As RuleTreeRule)
			_rule = value
			For Each rtr As RuleTreeRule In InnerList
				rtr.Parent = value
			Next
		End Set
	End Property

	<System.Xml.Serialization.XmlIgnore()> Public Property RuleTree() As RuleTree
		Get
			Return _ruleTree
		End Get
		Set(ByVal value As RuleTree)
			_ruleTree = value
			For Each rtr As RuleTreeRule In InnerList
				rtr.RuleTree = value
			Next
		End Set
	End Property

	Public Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
		For Each rtr As RuleTreeRule In List
			rtr.GetAnsiSources(addTo)
		Next
	End Sub
	Public Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
		For Each rtr As RuleTreeRule In List
			rtr.MapAnsiSources(mappings)
		Next
	End Sub

	''' <summary>
	''' The copy is a new collection with no owner or tree, so its rules hold Nothing for Parent and
	''' RuleTree until the copy is attached.
	''' </summary>
	Public Function DeepClone() As RuleTreeRuleCollection
		Dim result As New RuleTreeRuleCollection
		For Each rtr As RuleTreeRule In List
			result.Add(rtr.DeepClone)
		Next

		Return result
	End Function

	Public Function ToArray() As RuleTreeRule()
		' An empty collection yields an empty array, because the upper bound is -1.
		Dim result(List.Count - 1) As RuleTreeRule
		List.CopyTo(result, 0)
		Return result
	End Function
	Public Function ToListOf() As List(Of RuleTreeRule)
		Dim result As New List(Of RuleTreeRule)
		For Each rtr As RuleTreeRule In List
			result.Add(rtr)
		Next
		Return result
	End Function

End Class
