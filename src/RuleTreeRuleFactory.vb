''' <summary>
''' Builds default rule-tree conditions and rules from a table's data, choosing the condition type
''' by how many distinct values a column has. When GetUniqueValues succeeds within
''' MaxCategoricalCount, a column gets an in-list condition over those values; otherwise it gets a
''' scalar range from its minimum to its maximum. BuildDefaultRuleTree chains one conditional rule
''' per column into a single path, each rule holding the next as its only child. The segmented
''' builders instead produce one sibling rule per distinct value, plus one more for nulls.
''' </summary>
Public Class RuleTreeRuleFactory

	''' <summary>
	''' Columns that yield no rule are skipped without breaking the chain: for columns A, B and C
	''' where B fails, the result is A with child C. Any exception returns Nothing for the whole
	''' tree.
	''' </summary>
	Public Shared Function BuildDefaultRuleTree(ByVal dt As DataTable) As RuleTreeRule
		Try

			Dim newRegion As RuleTreeRule
			Dim firstRegion As RuleTreeRule = Nothing
			Dim prevRegion As RuleTreeRule = Nothing
			For Each dc As DataColumn In dt.Columns
				newRegion = BuildDefaultRuleTree(dc)
				If newRegion IsNot Nothing Then
					If firstRegion Is Nothing Then firstRegion = newRegion
					If prevRegion IsNot Nothing Then
						prevRegion.Rules.Add(newRegion)
					End If
					prevRegion = newRegion
				End If
			Next
			Return firstRegion
		Catch e As Exception
			Return Nothing
		End Try

	End Function
	Public Shared Function BuildDefaultRuleTree(ByVal dc As DataColumn) As RuleTreeRule
		' A table with no rows yields no rule for any of its columns.
		If dc.Table.Rows.Count > 0 Then
			Dim rtc As RuleTreeCondition = BuildDefaultRuleTreeCondition(dc)
			If rtc IsNot Nothing Then
				Dim ctr As New RuleTreeConditionalRule(dc.ColumnName)
				ctr.Conditions.Add(rtc)
				Return ctr
			End If
		End If
		Return Nothing
	End Function

	Public Shared Function BuildDefaultRuleTreeCondition(ByVal dc As DataColumn) As RuleTreeCondition
		Return BuildDefaultRuleTreeCondition(Nothing, dc)
	End Function

	Public Shared Function BuildDefaultRuleTreeCondition(ByVal dv As DataView, ByVal dc As DataColumn) As RuleTreeCondition
		Try
			Dim uniqueVals As New Hashtable
			' GetUniqueValues is used here as a test: a True result sends the collected values to
			' an in-list condition, and any other result falls back to a range condition.
			If If(dv Is Nothing, DatasetHelper.GetUniqueValues(uniqueVals, dc, RuleTreeRuleFactory.MaxCategoricalCount), DatasetHelper.GetUniqueValues(uniqueVals, dv, dc, RuleTreeRuleFactory.MaxCategoricalCount)) Then
				Return RuleTreeRuleFactory.BuildInListRuleTreeCondition(uniqueVals, dc)
			Else
				Return RuleTreeRuleFactory.BuildScalarRuleTreeConditions(dv, dc)
			End If
		Catch e As Exception
			TraceLog.Log(e)
			Return Nothing
		End Try
	End Function

	Public Shared Function BuildInListRuleTreeCondition(ByVal dc As DataColumn) As RuleTreeCondition
		Return RuleTreeRuleFactory.BuildInListRuleTreeCondition(DirectCast(Nothing, DataView), dc)
	End Function

	Public Shared Function BuildInListRuleTreeCondition(ByVal dv As DataView, ByVal dc As DataColumn) As RuleTreeCondition
		Dim uniqueVals As New Hashtable
		DatasetHelper.GetUniqueValues(uniqueVals, dv, dc)
		Return RuleTreeRuleFactory.BuildInListRuleTreeCondition(uniqueVals, dc)
	End Function

	Public Shared Function BuildInListRuleTreeCondition(ByVal values As IDictionary, ByVal dc As DataColumn) As RuleTreeCondition

		' DBNull is removed in place from the caller's dictionary, and its presence becomes the
		' condition's IncludeNull.
		Dim selectNull As Boolean = values.Contains(DBNull.Value)
		If selectNull Then values.Remove(DBNull.Value)
		Return New RuleTreeInListCondition(DataTableSqlDialect.MetaDataObject(dc), values.Keys, selectNull)

	End Function


	Public Shared Function BuildSegmentedRuleTreeCondition(ByVal dc As DataColumn) As RuleTreeRuleCollection
		Return BuildSegmentedRuleTreeCondition(dc, MaxCategoricalCount)
	End Function
	Public Shared Function BuildSegmentedRuleTreeCondition(ByVal dv As DataView, ByVal dc As DataColumn) As RuleTreeRuleCollection
		Return BuildSegmentedRuleTreeCondition(dv, dc, MaxCategoricalCount)
	End Function
	Public Shared Function BuildSegmentedRuleTreeCondition(ByVal dc As DataColumn, ByVal maxSegments As Integer) As RuleTreeRuleCollection
		Return BuildSegmentedRuleTreeCondition(Nothing, dc, maxSegments)
	End Function
	''' <summary>
	''' Returns Nothing both when GetUniqueValues reports False and when an exception is logged.
	''' </summary>
	Public Shared Function BuildSegmentedRuleTreeCondition(ByVal dv As DataView, ByVal dc As DataColumn, ByVal maxSegments As Integer) As RuleTreeRuleCollection
		Try
			Dim uniqueVals As New Hashtable

			If If(dv Is Nothing, DatasetHelper.GetUniqueValues(uniqueVals, dc, maxSegments), DatasetHelper.GetUniqueValues(uniqueVals, dv, dc, maxSegments)) Then

				Return buildRuleTreeConditions(uniqueVals, DataTableSqlDialect.MetaDataObject(dc))
			Else
				Return Nothing
			End If
		Catch e As Exception
			TraceLog.Log(e)
			Return Nothing
		End Try

	End Function

	Private Shared Function buildRuleTreeConditions(ByVal dict As IDictionary, ByVal amd As AnsiMetaDataObject) As RuleTreeRuleCollection
		Dim selectNull As Boolean = dict.Contains(DBNull.Value)
		If selectNull Then dict.Remove(DBNull.Value)
		Dim i As Integer
		Dim result As New RuleTreeRuleCollection
		For Each value As Object In dict.Keys
			Dim rtc As New RuleTreeInListCondition(CType(amd.Clone, AnsiMetaDataObject), dict.Keys, False)
			' Each rule gets its own in-list condition over the full domain with only flag i set,
			' so for keys {A, B} the first rule selects A and the second selects B. This relies on
			' dict.Keys enumerating in the same order on every pass.
			Dim bln(dict.Count - 1) As Boolean
			bln(i) = True
			rtc.ValueSelected = bln

			Dim rtr As New RuleTreeConditionalRule(amd.Column & " = " & value.ToString, rtc)
			result.Add(rtr)
			i += 1
		Next

		If selectNull Then
			' With all flags cleared and IncludeNull True, this condition reduces to IS NULL.
			Dim rtc As New RuleTreeInListCondition(CType(amd.Clone, AnsiMetaDataObject), dict.Keys, True)
			rtc.SetAllRuleDomain(False)
			result.Add(New RuleTreeConditionalRule("Null", rtc))
		End If
		Return result
	End Function

	''' <summary>
	''' Number of unique values a column can have before it will no longer be considered categorical during the rules building process
	''' </summary>
	Public Shared ReadOnly Property MaxCategoricalCount() As Integer
		Get
			Return 20
		End Get
	End Property

	Public Shared Function BuildScalarRuleTreeConditions(ByVal dc As DataColumn) As RuleTreeScalarRangeCondition
		Return BuildScalarRuleTreeConditions(Nothing, dc)
	End Function
	''' <summary>
	''' dv may be Nothing. The minimum and maximum become both the available and the selected range,
	''' and nulls are included.
	''' </summary>
	Public Shared Function BuildScalarRuleTreeConditions(ByVal dv As DataView, ByVal dc As DataColumn) As RuleTreeScalarRangeCondition
		Return New RuleTreeScalarRangeCondition(DataTableSqlDialect.MetaDataObject(dc), _
		  DatasetHelper.GetColumnDataAggregate(dv, dc, DatasetHelper.DataColumnAggregate.Min), _
		  DatasetHelper.GetColumnDataAggregate(dv, dc, DatasetHelper.DataColumnAggregate.Max))
	End Function

	<Obsolete()> _
	 Public Shared Function BuildDistinctDataViewInListRuleTreeConditions(ByVal dc As DataColumn) As RuleTreeInListCondition()
		' The array is sized before DBNull is removed, which leaves exactly one slot at the end
		' for the null-only condition. Each of the other conditions selects a single value and is
		' labelled with it.
		Dim i As Integer
		Try
			Dim rtir As RuleTreeInListCondition
			Dim selectNull As Boolean
			Dim uniqueVals As New Hashtable
			If Not DatasetHelper.GetUniqueValues(uniqueVals, dc, MaxCategoricalCount) Then
				Return Nothing
			End If
			Dim al As ICollection
			Dim result(uniqueVals.Count - 1) As RuleTreeInListCondition
			selectNull = uniqueVals.ContainsKey(DBNull.Value)
			If selectNull Then uniqueVals.Remove(DBNull.Value)
			al = uniqueVals.Keys
			For Each value As Object In al
				rtir = New RuleTreeInListCondition(DataTableSqlDialect.MetaDataObject(dc), al, False)
				rtir.SetAllRuleDomain(False)
				rtir.ValueSelected(i) = True
				rtir.Description = value.ToString
				result(i) = rtir
				i += 1
			Next
			If selectNull Then
				rtir = New RuleTreeInListCondition(DataTableSqlDialect.MetaDataObject(dc), al, True)
				rtir.SetAllRuleDomain(False)
				rtir.Description = "Null"
				result(i) = rtir
			End If

			Return result

		Catch e As Exception
			TraceLog.Log(e)
			Return Nothing
		End Try

	End Function

End Class
