''' <summary>
''' Defines the filter conditions that a rule tree attaches to its rules. Each condition turns its
''' settings into an SqlExpression through the Condition property, can be copied with Clone, and
''' reports or remaps the AnsiMetaDataObject it filters on through GetAnsiSources and
''' MapAnsiSources. The null-test, scalar-range and in-list conditions each target one column, held
''' in ValueExpression, and carry an IncludeNull flag. Range and in-list conditions can reload their
''' bounds or value domain from data through Refresh, which also resets the selection to everything
''' found. Object-typed values reach XML through arrays of DataSourceValue wrappers, which is why
''' that array type is declared as an XmlInclude.
''' </summary>
<Serializable(), System.Xml.Serialization.XmlInclude(GetType(DataSourceValue()))> Public MustInherit Class RuleTreeCondition
	Public Description As String

	Public MustOverride ReadOnly Property Condition() As SqlExpression

	Public MustOverride Function Clone() As RuleTreeCondition

	<NonSerialized()> Protected Shared Dialect As New DataTableSqlDialect

	''' <summary>
	''' The default implementations do nothing, so a condition that refers to no columns adds no
	''' sources and ignores mappings; subclasses that refer to columns override both methods.
	''' </summary>
	Public Overridable Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
	End Sub
	Public Overridable Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
	End Sub

End Class

<Serializable(), Obsolete()> Public MustInherit Class RuleTreeNullableCondition
	Inherits RuleTreeCondition
	Public IncludeNull As Boolean
End Class
<Serializable()> Public MustInherit Class RuleTreeNullableAnsiObjectCondition
	Inherits RuleTreeCondition
	Public IncludeNull As Boolean
	''' <summary>
	''' The single column this condition filters on; it is both the one source reported and the one
	''' object remapped.
	''' </summary>
	Public ValueExpression As AnsiMetaDataObject

	Public Overrides Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
		addTo.Add(ValueExpression)
	End Sub
	Public Overrides Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
		RepositoryObjectMappingHelper.MapAnsiObject(ValueExpression, mappings)
	End Sub

End Class
<Serializable()> Public Class RuleTreeNullCondition
	Inherits RuleTreeNullableAnsiObjectCondition

	''' <summary>
	''' The parameterless constructor is kept for serializers and leaves ValueExpression empty;
	''' other code is meant to use the two-argument form.
	''' </summary>
	<Obsolete("Serialization")> Public Sub New()
	End Sub
	''' <summary>
	''' isNull chooses an IS NULL test (True) or an IS NOT NULL test (False). If the expression's
	''' text is Age, the description becomes "Age is not Null" for False.
	''' </summary>
	Public Sub New(ByVal valueExpression As AnsiMetaDataObject, ByVal isNull As Boolean)
		Me.ValueExpression = valueExpression
		Me.IncludeNull = isNull
		Description = valueExpression.ToString & If(isNull, " is Null", " is not Null")
	End Sub

	Public Overrides Function Clone() As RuleTreeCondition
		' This is a shallow copy, so the clone shares its ValueExpression with this instance,
		' whereas the range and in-list clones copy theirs.
		Return DirectCast(Me.MemberwiseClone, RuleTreeCondition)
	End Function
	Public Overrides ReadOnly Property Condition() As SqlExpression
		Get
			Dim value As New SqlMetaDataExpression(ValueExpression)
			If IncludeNull Then
				Return New SqlIsNullExpression(value)
			Else
				Return New SqlIsNotNullExpression(value)
			End If
		End Get
	End Property

End Class

''' <summary>
''' Holds conditions in insertion order; Add silently ignores Nothing and any condition that
''' List.Contains already finds.
''' </summary>
<Serializable()> Public Class RuleTreeConditionCollection
	Inherits CollectionBase

	Public Sub Add(ByVal value As RuleTreeCondition)
		If value IsNot Nothing AndAlso Not List.Contains(value) Then
			List.Add(value)
		End If
	End Sub

	Public Default Property Item(ByVal index As Integer) As RuleTreeCondition
		Get
			Return CType(List.Item(index), RuleTreeCondition)
		End Get
		Set(ByVal Value As RuleTreeCondition)
			List.Item(index) = Value
		End Set
	End Property

	Public Sub Remove(ByVal value As Object)
		List.Remove(value)
	End Sub

End Class
<Serializable()> Public Class RuleTreeScalarRangeCondition
	Inherits RuleTreeNullableAnsiObjectCondition
	Implements IRuleTreeRuleRefresh

	''' <summary>
	''' RangeMin and RangeMax hold the lowest and highest values found in the data; ValueMin and
	''' ValueMax hold the currently selected bounds that Condition uses. The XML serializer skips
	''' all four, and they travel through RangeValues instead.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> Public RangeMin As Object
	<System.Xml.Serialization.XmlIgnore()> Public RangeMax As Object
	<System.Xml.Serialization.XmlIgnore()> Public ValueMin As Object
	<System.Xml.Serialization.XmlIgnore()> Public ValueMax As Object

	''' <summary>
	''' XML form of the four bounds, hidden from editors. The getter packs them in the fixed order
	''' RangeMin, RangeMax, ValueMin, ValueMax, and the setter reads them back by those same
	''' indexes, so it expects at least four elements.
	''' </summary>
	<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Property RangeValues() As Object
		Get
			Dim result() As Object = {RangeMin, RangeMax, ValueMin, ValueMax}
			Return DataSourceValue.WrapValues(result)
		End Get
		Set(ByVal Value As Object)
			Dim values As DataSourceValue() = TryCast(Value, DataSourceValue())
			' Anything that is not a DataSourceValue array, Nothing included, leaves the current
			' bounds unchanged.
			If values Is Nothing Then Exit Property
			Me.RangeMin = values(0).Object
			Me.RangeMax = values(1).Object
			Me.ValueMin = values(2).Object
			Me.ValueMax = values(3).Object
		End Set
	End Property

	Public Sub New()
		' IncludeNull starts as True, so a range built by this constructor or by the DataColumn
		' one also matches nulls; Refresh never changes the flag.
		Me.IncludeNull = True
	End Sub
	Private Sub New(ByVal description As String)
		Me.New()

		Me.Description = description
	End Sub

	Public Sub New(ByVal valueExpression As AnsiMetaDataObject, ByVal minValue As Object, ByVal maxValue As Object)
		Me.New(valueExpression, minValue, maxValue, True)
	End Sub
	Public Sub New(ByVal valueExpression As AnsiMetaDataObject, ByVal minValue As Object, ByVal maxValue As Object, ByVal includeNull As Boolean)
		' Chains through the private constructor, which sets IncludeNull to True and Description
		' to the expression text plus " Value Range", before the lines below overwrite
		' IncludeNull.
		Me.New(valueExpression.ToString & " Value Range")
		Me.ValueExpression = valueExpression
		Me.ValueMin = minValue ' setting the selected value equal to the range min to start
		Me.ValueMax = maxValue ' setting the selected value equal to the range max to start
		Me.RangeMin = minValue
		Me.RangeMax = maxValue
		Me.IncludeNull = includeNull
	End Sub
	''' <summary>
	''' Looks the column up by name in its own table, so dc must belong to a table; Refresh then
	''' fills both the available and the selected range from that table's data.
	''' </summary>
	Public Sub New(ByVal dc As DataColumn)
		Me.New()
		Me.ValueExpression = New AnsiMetaDataObject
		Me.ValueExpression.Column = dc.ColumnName
		Me.Description = Me.ValueExpression.ToString & " Values"
		Refresh(dc.Table)
	End Sub

	Public Overrides ReadOnly Property Condition() As SqlExpression
		Get
			Dim value As New SqlMetaDataExpression(ValueExpression)
			' value between Value.min And Value.max Or value Is null'
			If IncludeNull Then
				' Nulls are added with OR because a range comparison on a null value is not true
				' in SQL.
				Return _
				  New SqlOrExpression(
					New SqlBetweenExpression(value, Me.ValueMin, Me.ValueMax),
					New SqlIsNullExpression(value)
				  )
			Else
				' The result is (IS NULL OR BETWEEN) AND NOT IS NULL. The NOT cancels the null
				' branch, leaving exactly the non-null values that fall within ValueMin to
				' ValueMax.
				Return _
				  New SqlAndExpression(
					New SqlOrExpression(
					  New SqlIsNullExpression(value),
					  New SqlBetweenExpression(value, Me.ValueMin, Me.ValueMax)
					),
					New SqlNotExpression(
					  New SqlIsNullExpression(value)
					)
				  )
			End If
		End Get
	End Property

	''' <summary>
	''' Resets both the available range and the selected range to the column's minimum and maximum
	''' in dt, discarding any narrower selection. The column is found by ValueExpression.Column, so
	''' dt must contain a column with that name.
	''' </summary>
	Public Sub Refresh(ByVal dt As DataTable) Implements IRuleTreeRuleRefresh.Refresh
		Try
			RangeMin = DatasetHelper.GetColumnDataAggregate(dt.Columns(ValueExpression.Column), DatasetHelper.DataColumnAggregate.Min)
			RangeMax = DatasetHelper.GetColumnDataAggregate(dt.Columns(ValueExpression.Column), DatasetHelper.DataColumnAggregate.Max)
			ValueMin = RangeMin
			ValueMax = RangeMax
		Catch e As Exception
			Throw e
		End Try
	End Sub

	Public Overrides Function Clone() As RuleTreeCondition
		' MemberwiseClone copies every field; ValueExpression is then replaced by its own clone so
		' that editing the copy's column reference leaves this condition untouched.
		Dim result As RuleTreeScalarRangeCondition = Me.MemberwiseClone
		result.ValueExpression = CType(Me.ValueExpression.Clone, AnsiMetaDataObject)
		result.RangeMax = Me.RangeMax
		result.RangeMin = Me.RangeMin
		result.ValueMax = Me.ValueMax
		result.ValueMin = Me.ValueMin
		Return result
	End Function

End Class
<Serializable()> Public Class RuleTreeInListCondition
	Inherits RuleTreeNullableAnsiObjectCondition
	Implements IRuleTreeRuleRefresh


	''' <summary>
	''' The full list of values that can be picked. ValueSelected is a parallel array in which
	''' ValueSelected(i) says whether RuleDomain(i) is selected, so SelectedDomain needs
	''' ValueSelected to be at least as long as RuleDomain.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> Public RuleDomain As Object() = New Object() {}
	Public ValueSelected() As Boolean


	''' <summary>
	''' XML form of RuleDomain. A value that is not a DataSourceValue array, Nothing included,
	''' resets the domain to empty, and ValueSelected is not resized here.
	''' </summary>
	<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Property DomainValues() As Object
		Get
			Return DataSourceValue.WrapValues(RuleDomain)
		End Get
		Set(ByVal Value As Object)
			Dim values As DataSourceValue() = TryCast(Value, DataSourceValue())
			RuleDomain = If(values Is Nothing, New Object() {}, DataSourceValue.UnWrapValues(values))
		End Set
	End Property


	Public Sub New()
	End Sub

	Private Sub New(ByVal description As String)
		Me.Description = description
	End Sub
	Public Sub New(ByVal valueExpression As AnsiMetaDataObject, ByVal values As ICollection, ByVal includeNull As Boolean)
		Me.New()
		NewHelper(valueExpression, values, includeNull)
		SetAllRuleDomain(True)
	End Sub
	''' <summary>
	''' Keeps only the first values.Count flags of selections, so selections must hold at least that
	''' many. For three values with selections {True, False, True, True}, ValueSelected becomes
	''' {True, False, True}.
	''' </summary>
	Public Sub New(ByVal valueExpression As AnsiMetaDataObject, ByVal values As ICollection, ByVal selections() As Boolean, ByVal includeNull As Boolean)
		Me.New()
		NewHelper(valueExpression, values, includeNull)
		Dim tempBool(values.Count - 1) As Boolean
		Array.Copy(selections, tempBool, values.Count)
		ValueSelected = tempBool

	End Sub
	''' <summary>
	''' Unlike the range version, Refresh here also sets IncludeNull, according to whether the
	''' column holds any nulls.
	''' </summary>
	Public Sub New(ByVal dc As DataColumn)
		Me.New()
		Me.ValueExpression = New AnsiMetaDataObject
		Me.ValueExpression.Column = dc.ColumnName
		Me.Description = Me.ValueExpression.ToString & " Values"
		Refresh(dc.Table)
	End Sub

	Private Sub NewHelper(ByVal valueExpression As AnsiMetaDataObject, ByVal values As ICollection, ByVal includeNull As Boolean)
		Me.Description = valueExpression.ToString & " Values"
		Me.ValueExpression = valueExpression
		Me.IncludeNull = includeNull
		copyDataValuesIn(values)
	End Sub

	Public Overrides Function Clone() As RuleTreeCondition
		' Copies the column reference, the flags and the domain array, so toggling selections on
		' the copy leaves this one unchanged; the domain's elements themselves are shared, because
		' Array.Clone is shallow.
		Dim result As RuleTreeInListCondition = Me.MemberwiseClone
		result.ValueExpression = CType(Me.ValueExpression.Clone, AnsiMetaDataObject)
		result.ValueSelected = CType(Me.ValueSelected.Clone, Boolean())
		result.RuleDomain = CType(Me.RuleDomain.Clone, Object())
		Return result

	End Function

	''' <summary>
	''' Walks RuleDomain by index and returns, in domain order, the values whose flag is set. A
	''' domain {A, B, C} with flags {False, True, True} yields {B, C}.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property SelectedDomain() As ICollection
		Get
			Dim result As New ArrayList
			For i As Integer = 0 To RuleDomain.Length - 1
				If ValueSelected(i) Then
					result.Add(RuleDomain(i))
				End If
			Next
			Return result
		End Get
	End Property

	''' <summary>
	''' Replaces RuleDomain with a new array in the collection's enumeration order. ValueSelected is
	''' left alone, so callers follow this call with a selection update.
	''' </summary>
	Private Sub copyDataValuesIn(ByVal values As ICollection)
		Dim array(values.Count - 1) As Object
		values.CopyTo(array, 0)
		RuleDomain = array
	End Sub

	''' <summary>
	''' Rebuilds ValueSelected to match the current RuleDomain length, with every flag set to val.
	''' </summary>
	Public Sub SetAllRuleDomain(ByVal val As Boolean)
		Dim tempBool(RuleDomain.Length - 1) As Boolean
		For i As Integer = 0 To tempBool.Length - 1
			tempBool(i) = val
		Next
		ValueSelected = tempBool
	End Sub

	Public Overrides ReadOnly Property Condition() As SqlExpression
		Get
			Dim sub_selected As ICollection = SelectedDomain
			Dim value As New SqlMetaDataExpression(ValueExpression)
			' An empty selection is not turned into an IN list; it reduces to IS NULL when nulls
			' are included and to an always-false expression otherwise.
			If sub_selected.Count > 0 Then
				If IncludeNull Then
					Return _
						New SqlOrExpression(
						  New SqlInExpression(value, sub_selected),
						  New SqlIsNullExpression(value)
						)
				Else
					' This has the same shape as the range condition: NOT IS NULL cancels the null
					' branch, leaving the non-null values in the selection.
					Return _
						New SqlAndExpression(
						  New SqlOrExpression(
							New SqlIsNullExpression(value),
							New SqlInExpression(value, sub_selected)
						  ),
						  New SqlNotExpression(
							New SqlIsNullExpression(value)
						  )
						)
				End If
			Else
				If IncludeNull Then
					Return _
					  New SqlIsNullExpression(value)
				Else
					Return _
					  New SqlFalseExpression
				End If
			End If
		End Get
	End Property


	''' <summary>
	''' Builds the domain only from the distinct values visible through dv, so rows filtered out of
	''' the view are not offered. A DBNull among those values leaves the domain and turns
	''' IncludeNull on; if there is none, IncludeNull becomes False. Every remaining value starts
	''' selected.
	''' </summary>
	Public Sub Refresh(ByVal dv As DataView)
		Try
			Dim values As New Hashtable
			DatasetHelper.GetUniqueValues(values, dv, dv.Table.Columns(ValueExpression.Column))
			Dim tempIncNull As Boolean = values.ContainsKey(System.DBNull.Value)
			If tempIncNull Then values.Remove(System.DBNull.Value)

			IncludeNull = tempIncNull
			copyDataValuesIn(values.Keys)
			SetAllRuleDomain(True)
		Catch e As Exception
			Throw e
		End Try
	End Sub

	''' <summary>
	''' Works the same way as the DataView overload, but over every row of dt's column.
	''' </summary>
	Public Sub Refresh(ByVal dt As DataTable) Implements IRuleTreeRuleRefresh.Refresh
		Try
			Dim values As New Hashtable
			DatasetHelper.GetUniqueValues(values, dt.Columns(ValueExpression.Column))
			Dim tempIncNull As Boolean = values.ContainsKey(System.DBNull.Value)
			If tempIncNull Then values.Remove(System.DBNull.Value)

			IncludeNull = tempIncNull
			copyDataValuesIn(values.Keys)
			SetAllRuleDomain(True)
		Catch e As Exception
			Throw e
		End Try
	End Sub
End Class

<Serializable(), Obsolete()> Public Class RuleTreeRelationCondition
	Inherits RuleTreeCondition

	Public Left As AnsiMetaDataObject
	Public Right As AnsiMetaDataObject
	Public Comparison As Operand

	Public Overrides Function Clone() As RuleTreeCondition
		Return Nothing
	End Function

	Public Overrides ReadOnly Property Condition() As SqlExpression
		Get
			Return New SqlEqualExpression()
		End Get
	End Property

	''' <summary>
	''' Reports both sides, Left first and then Right.
	''' </summary>
	Public Overrides Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
		addTo.Add(Left)
		addTo.Add(Right)
	End Sub
	Public Overrides Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
		RepositoryObjectMappingHelper.MapAnsiObject(Left, mappings)
		RepositoryObjectMappingHelper.MapAnsiObject(Right, mappings)
	End Sub

	Public Enum Operand
		Equal
		LessThan
		GreaterThan
		LessThanOrEqual
		GreaterThanOrEqual
		NotEqual
	End Enum

End Class
