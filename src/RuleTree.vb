' Models a segmentation as a tree of rules that filters a DataTable. A RuleTree owns a top-level
' rule collection, and each RuleTreeRule owns its child rules. A rule's filter is the AND of its
' own RuleExpression and those of all its ancestors. Conditional rules AND their conditions, and
' else rules AND the negations of their siblings. The tree exports rows or builds a combined view
' from rules flagged ExportRows. Back-references to parent and tree are excluded from
' serialization and are re-attached through property setters, so they must be restored before path
' expressions or Siblings are used.
Imports System.Xml.Serialization

#Region "RuleTree"
<Serializable()> _
Public Class RuleTree

    Public Description As String = "New Segmentation"

    <Obsolete()> Private _postDeserialization As Boolean
    ''' <summary>
    ''' Each instance gets a fresh GUID string, and DeepClone replaces it.
    ''' </summary>
    Public Identifier As String = System.Guid.NewGuid.ToString


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Passing True seeds the tree with a row-count aggregate. The parameterless constructor leaves
    ''' DataAggregates empty.
    ''' </summary>
    Public Sub New(ByVal createDefaultAggregates As Boolean)
        If createDefaultAggregates Then
            Me.DataAggregates.Add(New RuleTreeDataRowCountAggregate)
        End If
    End Sub
#Region "Rule Stuff"
    Private _rules As New RuleTreeRuleCollection

    Public Property Rules() As RuleTreeRuleCollection
        Get
            ' The tree repairs the ownership of its top-level collection on read. That collection
            ' has no owning rule and points back at this tree, which can matter after
            ' deserialization or MemberwiseClone.
            If Not _rules.RuleTree Is Me Then
                _rules.Rule = Nothing
                _rules.RuleTree = Me
            End If
            Return _rules
        End Get
        Set(ByVal value As RuleTreeRuleCollection)
            _rules = value
            _rules.Rule = Nothing
            _rules.RuleTree = Me
        End Set
    End Property

    Public Function FindRule(ByVal id As String) As RuleTreeRule
        Return FindRule(id, Me.Rules)
    End Function

    ''' <summary>
    ''' Depth-first, pre-order search that returns the first rule whose Identifier matches, or
    ''' Nothing if none matches.
    ''' </summary>
    Public Function FindRule(ByVal id As String, ByVal rules As RuleTreeRuleCollection) As RuleTreeRule
        For Each x As RuleTreeRule In rules
            If x.Identifier = id Then
                Return x
            Else
                Dim y As RuleTreeRule = FindRule(id, x.Rules)
                If Not y Is Nothing Then Return y
            End If
        Next
        Return Nothing
    End Function


#End Region


    ''' <summary>
    ''' The destination clones the source schema, so columns 0..n-1 line up by position. rule_id is
    ''' appended last, which is why the copy loop writes it at the final index. If no rule is
    ''' flagged for export, a full copy of the source is returned instead of an empty table.
    ''' </summary>
    Public Function ExportRows(ByVal source As System.Data.DataTable, ByVal addRuleIdentifier As Boolean) As System.Data.DataTable
        Dim dt As DataTable = source.Clone()
        If addRuleIdentifier Then dt.Columns.Add("rule_id", GetType(System.String))
        Dim exportedRules As New List(Of RuleTreeRule)
        ExportRows(Me.Rules, exportedRules, addRuleIdentifier, source, dt)

        If exportedRules.Count > 0 Then
            Return dt
        Else
            Return source.Copy()
        End If



    End Function

    Private Sub ExportRows(ByVal rc As RuleTreeRuleCollection, ByVal exportedRules As List(Of RuleTreeRule), ByVal addRuleIdentifier As Boolean, ByVal source As System.Data.DataTable, ByVal dest As System.Data.DataTable)
        Dim fromColCount As Integer = source.Columns.Count - 1
        Dim toColCount As Integer = dest.Columns.Count - 1
        ' Rows are appended once per flagged rule. If a parent and its child are both flagged, a
        ' row matching the child also matches the parent, so it appears twice, once with each
        ' ExportClassification.
        For Each r As RuleTreeRule In rc
            If r.ExportRows Then
                exportedRules.Add(r)
                Dim dv As DataView = r.DataView(source)
                ' When the rule's DataView fails and returns Nothing, the range is 0 To -1 and no
                ' rows are copied.
                For i As Integer = 0 To If(dv Is Nothing, -1, dv.Count - 1)
                    Dim row As DataRow = dv.Item(i).Row
                    Dim newRow As DataRow = dest.NewRow()
                    For c As Integer = 0 To fromColCount
                        newRow(c) = row(c)
                    Next
                    If addRuleIdentifier Then newRow(toColCount) = r.ExportClassification
                    dest.Rows.Add(newRow)
                Next
            End If
            ' Recursion happens whether or not this rule is flagged, so flagged descendants of
            ' unflagged rules still export.
            ExportRows(r.Rules, exportedRules, addRuleIdentifier, source, dest)
        Next

    End Sub

    Public DisplaySettings As New RuleTreeDisplaySettings

    ''' <summary>
    ''' ORs the full path expressions of every flagged rule into one WHERE clause, so each source
    ''' row appears at most once, unlike ExportRows. Errors are logged and produce Nothing.
    ''' </summary>
    Public Function DataView(ByVal dt As DataTable) As DataView
        Try
            Dim orExpr As SqlOrExpression = New SqlOrExpression
            Dim s As SelectSqlStatement = New SelectSqlStatement(New DataTableDataSource(dt))
            s.WhereClause = orExpr
            AddDataView(Me.Rules, orExpr)
            Return s.DataView(dt)
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    Private Sub AddDataView(ByVal rc As RuleTreeRuleCollection, ByVal exp As SqlOrExpression)
        For Each r As RuleTreeRule In rc
            If r.ExportRows Then exp.Add(r.RulePathExpression)
            AddDataView(r.Rules, exp)
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone shares Rules, DataAggregates and DisplaySettings with the original, so each
    ''' is replaced with its own deep copy. The Rules setter re-points the new collection at the
    ''' clone.
    ''' </summary>
    Public Function DeepClone() As RuleTree
        Dim newRT As RuleTree = MyBase.MemberwiseClone
        newRT.Identifier = System.Guid.NewGuid.ToString
        newRT.Rules = New RuleTreeRuleCollection
        Dim r As RuleTreeRule
        For Each r In Me.Rules
            newRT.Rules.Add(r.DeepClone)
        Next
        newRT.DataAggregates = Me.DataAggregates.DeepClone
        newRT.DisplaySettings = Me.DisplaySettings.DeepClone
        Return newRT
    End Function

    ''' <summary>
    ''' Maps each rule Identifier in fromTree to the rule at the same position in toTree, level by
    ''' level, such as a tree and its DeepClone. Both trees must have the same shape. Extra rules in
    ''' toTree are ignored, a missing one makes Item throw, and a repeated identifier makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Public Function GenerateBridge(ByVal fromTree As RuleTree, ByVal toTree As RuleTree) As Dictionary(Of String, RuleTreeRule)
        Dim returnValue As New Dictionary(Of String, RuleTreeRule)
        GenerateBridge(fromTree.Rules, toTree.Rules, returnValue)
        Return returnValue
    End Function
    Private Sub GenerateBridge(ByVal fromRules As RuleTreeRuleCollection, ByVal toRules As RuleTreeRuleCollection, ByVal bridge As Dictionary(Of String, RuleTreeRule))
        Dim i As Integer
        For i = 0 To fromRules.Count - 1
            bridge.Add(fromRules.Item(i).Identifier, toRules.Item(i))
            GenerateBridge(fromRules.Item(i).Rules, toRules.Item(i).Rules, bridge)
        Next
    End Sub

    Private _dataAggregates As New RuleTreeDataAggregateCollection
    Public Property DataAggregates() As RuleTreeDataAggregateCollection
        Get
            Return _dataAggregates
        End Get
        Set(ByVal value As RuleTreeDataAggregateCollection)
            _dataAggregates = value
        End Set
    End Property


    Public Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
        Me.Rules.GetAnsiSources(addTo)
    End Sub
    Public Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
        Me.Rules.MapAnsiSources(mappings)
    End Sub


End Class
#End Region

#Region "Display Settings"
<Serializable()> _
Public Class RuleTreeDisplaySettings

    Public LayoutFlowDirection As LayoutFlowDirection = LayoutFlowDirection.Right



    ''' <summary>
    ''' The only field is an enum, so a memberwise copy is fully independent.
    ''' </summary>
    Public Function DeepClone() As RuleTreeDisplaySettings
        Dim newRTDS As RuleTreeDisplaySettings = MyBase.MemberwiseClone
        Return newRTDS
    End Function


End Class
#End Region

#Region "Rules For the Rule Tree"


''' <summary>
''' XmlInclude lets XmlSerializer write and read the derived rule types wherever a
''' RuleTreeRule-typed member holds them.
''' </summary>
<Serializable(), XmlInclude(GetType(RuleTreeConditionalRule)), XmlInclude(GetType(RuleTreeElseRule))> _
Public Class RuleTreeRule

    Public Sub New()

    End Sub
    Public Sub New(ByVal description As String)
        Me.Description = description
    End Sub

    Protected Shared Function NewId() As String
        NewId = System.Guid.NewGuid().ToString()
    End Function

    Private _id As String = NewId()
    Public Property Identifier() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Description As String = "New Segment"

    Public ExportRows As Boolean = False

    ''' <summary>
    ''' Sets the flag on this rule and on every descendant.
    ''' </summary>
    Public Sub SetExportRows(ByVal value As Boolean)
        ExportRows = value
        SetExportRows(Me.Rules, value)
    End Sub

    Public Shared Sub SetExportRows(ByVal rules As RuleTreeRuleCollection, ByVal value As Boolean)
        For Each r As RuleTreeRule In rules
            r.ExportRows = value
            SetExportRows(r.Rules, value)
        Next
    End Sub

    Public ExportClassificationDescription As String = ""

    ''' <summary>
    ''' This is the value written into the rule_id export column. It falls back to Description when
    ''' no classification text is set.
    ''' </summary>
    Public ReadOnly Property ExportClassification() As String
        Get
            If Me.ExportClassificationDescription <> "" Then
                Return Me.ExportClassificationDescription
            Else
                Return Me.Description
            End If
        End Get
    End Property

    ''' <summary>
    ''' Excluded from binary and XML serialization, so it is Nothing after loading until reassigned.
    ''' </summary>
    <NonSerialized()> Private _ruleTree As RuleTree

    <XmlIgnore()> Public Property RuleTree() As RuleTree
        Get
            Return Me._ruleTree
        End Get
        Set(ByVal value As RuleTree)
            Me._ruleTree = value
            Me.Rules.RuleTree = value
        End Set
    End Property

    <NonSerialized()> Private _parent As RuleTreeRule
    ''' <summary>
    ''' This needs to be carefully called or the class will lose track of the parent.
    ''' </summary>
    <XmlIgnore()> Public Property Parent() As RuleTreeRule
        Get
            Return _parent
        End Get
        Set(ByVal value As RuleTreeRule)
            _parent = value
            ' Assigning a parent also claims this rule's own child collection, re-setting its Rule
            ' to this rule.
            Me._rules.Rule = Me
        End Set
    End Property

    ''' <summary>
    ''' A top-level rule returns its tree's Rules, so RuleTree must be set for such rules.
    ''' </summary>
    Public Function Siblings() As RuleTreeRuleCollection
        If Me.Parent Is Nothing Then
            Return Me.RuleTree.Rules
        Else
            Return Me.Parent.Rules
        End If
    End Function

    ''' <summary>
    ''' The child collection is created already owned by this rule.
    ''' </summary>
    Private _rules As RuleTreeRuleCollection = RuleTreeRuleCollection.NewOwnedCollection(Me)
    Public Property Rules() As RuleTreeRuleCollection
        Get
            Return Me._rules
        End Get
        Set(ByVal value As RuleTreeRuleCollection)
            Me._rules = value
            Me._rules.Rule = Me
            Me._rules.RuleTree = Me.RuleTree
        End Set
    End Property

    ''' <summary>
    ''' Filters by the full path, so the result also respects every ancestor's conditions.
    ''' </summary>
    Public Function DataView(ByVal dt As DataTable) As DataView
        Try
            Dim s As SelectSqlStatement = New SelectSqlStatement(New DataTableDataSource(dt))
            s.WhereClause = Me.RulePathExpression
            Return s.DataView(dt)
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' The base rule adds no restriction, and RulePathExpression skips a Nothing result.
    ''' </summary>
    Public Overridable Function RuleExpression() As SqlExpression
        Return Nothing
    End Function
    Public Function RulePathExpression() As SqlExpression
        Dim andExpr As New SqlAndExpression
        RulePathExpression(andExpr)
        Return andExpr
    End Function
    Private Sub RulePathExpression(ByVal andExpr As SqlAndExpression)
        ' Recursion reaches the root first, so terms are added root-first. For root A with
        ' condition a and child B with condition b, B's path is AND(a, b).
        If Not Parent Is Nothing Then Parent.RulePathExpression(andExpr)
        Dim x As SqlExpression = Me.RuleExpression
        If Not x Is Nothing Then andExpr.Add(x)
    End Sub

    Public Overridable Function DeepClone() As RuleTreeRule
        ' MemberwiseClone copies the Parent and RuleTree references unchanged, so the clone still
        ' points at the original's parent and tree until it is reattached. Children and aggregates
        ' are deep-copied and the identifier is renewed.
        Dim newR As RuleTreeRule = MyBase.MemberwiseClone
        newR.Identifier = NewId()
        newR.Rules = Me.Rules.DeepClone
        newR.DataAggregates = Me.DataAggregates.DeepClone
        Return newR
    End Function

    Public Overridable Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
        Me.Rules.GetAnsiSources(addTo)
    End Sub
    Public Overridable Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
        Me.Rules.MapAnsiSources(mappings)
    End Sub


    Private _dataAggregates As New RuleTreeDataAggregateCollection
    Public Property DataAggregates() As RuleTreeDataAggregateCollection
        Get
            Return _dataAggregates
        End Get
        Set(ByVal value As RuleTreeDataAggregateCollection)
            _dataAggregates = value
        End Set
    End Property


End Class

<Serializable()> _
Public Class RuleTreeConditionalRule
    Inherits RuleTreeRule

    Public Conditions As New RuleTreeConditionCollection


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal description As String)
        MyBase.New(description)
    End Sub

    Public Sub New(ByVal rtc As RuleTreeCondition)
        MyBase.New(rtc.Description)
        Me.Conditions.Add(rtc)
    End Sub

    Public Sub New(ByVal description As String, ByVal rtc As RuleTreeCondition)
        MyBase.New(description)
        Me.Conditions.Add(rtc)
    End Sub

    ''' <summary>
    ''' A rule with no conditions yields an empty AND expression.
    ''' </summary>
    Public Overrides Function RuleExpression() As SqlExpression
        Dim x As New SqlAndExpression
        For Each y As RuleTreeCondition In Conditions
            x.Add(y.Condition)
        Next
        Return x
    End Function

    Public Overrides Function DeepClone() As RuleTreeRule
        Dim newR As RuleTreeConditionalRule = MyBase.DeepClone
        newR.Conditions = New RuleTreeConditionCollection
        ' Each condition is cloned, so edits to the copy's conditions do not reach the original.
        For Each c As RuleTreeCondition In Me.Conditions
            newR.Conditions.Add(c.Clone)
        Next
        Return newR
    End Function

    Public Overrides Sub GetAnsiSources(ByVal addTo As List(Of AnsiMetaDataObject))
        For Each c As RuleTreeCondition In Me.Conditions
            c.GetAnsiSources(addTo)
        Next
        Me.Rules.GetAnsiSources(addTo)
    End Sub
    Public Overrides Sub MapAnsiSources(ByVal mappings As List(Of AnsiMetaDataObjectMapping))
        For Each c As RuleTreeCondition In Me.Conditions
            c.MapAnsiSources(mappings)
        Next
        Me.Rules.MapAnsiSources(mappings)
    End Sub
End Class

<Serializable()> _
Public Class RuleTreeElseRule
    Inherits RuleTreeRule

    Public Sub New()
        MyBase.New("Else")
    End Sub

    ''' <summary>
    ''' Matches what no sibling matches. With siblings A (x&gt;5) and B (y=1), this yields
    ''' NOT(x&gt;5) AND NOT(y=1). Only the siblings' own expressions are negated, because the shared
    ''' ancestor constraint is added by RulePathExpression. Other else rules and siblings with a
    ''' Nothing expression are skipped. A lone else rule adds no restriction.
    ''' </summary>
    Public Overrides Function RuleExpression() As SqlExpression
        Dim x As New SqlAndExpression
        Dim rv As RuleTreeRuleCollection = If(Me.Parent Is Nothing, Me.RuleTree.Rules, Me.Parent.Rules)
        If rv.Count <= 1 Then Return Nothing
        Dim r As RuleTreeRule
        Dim expr As SqlExpression
        For Each r In rv
            If Not r Is Me AndAlso Not TypeOf (r) Is RuleTreeElseRule Then
                expr = r.RuleExpression()
                If expr IsNot Nothing Then x.Add(New SqlNotExpression(expr))
            End If
        Next
        Return x
    End Function

End Class

#End Region
