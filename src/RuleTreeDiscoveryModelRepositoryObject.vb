''' <summary>
''' Stores a rule tree built over a source result set, and can clone itself into a new context with
''' the tree's unmapped ANSI sources remapped and its source handle redirected. Before each persist
''' it recomputes a kin identifier by hashing the source's kin identifier together with the sorted
''' SQL text of every leaf rule's path condition. A second class runs the rule tree's row export
''' over the source table, then wraps the output in a compact dataset object that is persisted
''' together with it. The aggregate classes compute a count, coverage, ratio or column aggregate
''' from either a whole DataTable or a filtered DataView.
''' </summary>
Public Class RuleTreeDiscoveryModelRepositoryObject
    Inherits MutableRepositoryObject
    Implements IRepositoryObjectExecutable, IReferencesMap, IDataSourceMap

#Region "Constructors"

Public Sub New()
    MyBase.New()
End Sub

''' <summary>
''' Only the handle is kept here; the source object itself is resolved later, on first read of
''' SourceObject.
''' </summary>
Public Sub New(ByVal sourceHandle As RepositoryObjectHandle)
    Me.New()

    _sourceHandle = sourceHandle
End Sub
#End Region

#Region "Private Members"

Private _sourceHandle As RepositoryObjectHandle
''' <summary>
''' Cache for the object behind _sourceHandle, filled by SourceObject and cleared whenever
''' SourceHandle is assigned.
''' </summary>
Private _sourceObject As RepositoryObject

Private _ruleTree As New RuleTree(True)

''' <summary>
''' Walks the rule collection depth-first, collecting the ANSI objects of every rule expression,
''' including those of all nested child rules, into the caller's list.
''' </summary>
Private Sub getAnsiMetaData(ByVal rc As RuleTreeRuleCollection, ByVal objects As List(Of AnsiMetaDataObject))
    For Each rule As RuleTreeRule In rc
        RepositoryObjectMappingHelper.AddAnsiObjects(rule.RuleExpression, objects)

        getAnsiMetaData(rule.Rules, objects)
    Next
End Sub

#End Region

#Region "Public Properties"

Public Property SourceHandle() As RepositoryObjectHandle
    Get
        Return _sourceHandle
    End Get
    Set(ByVal value As RepositoryObjectHandle)
        _sourceHandle = Value

        ' Drops the cached object so the next SourceObject read resolves against the new handle
        ' rather than the old one.
        _sourceObject = Nothing
    End Set
End Property

Public ReadOnly Property SourceObject() As RepositoryObject
    Get
        If _sourceObject Is Nothing Then
            _sourceObject = Repository.TryGetObject(Me.SourceHandle)
        End If
        Return _sourceObject
    End Get
End Property

Public ReadOnly Property SourceSet() As DataTable
    Get
        ' CType returns Nothing when SourceObject is Nothing, so the .Result access then throws; a
        ' source object that does not implement IRepositoryObjectResult makes the cast throw
        ' instead.
        Return CType(Me.SourceObject, IRepositoryObjectResult).Result
    End Get
End Property

Public Property RuleTree() As RuleTree
    Get
        Return _ruleTree
    End Get
    Set(ByVal value As RuleTree)
        _ruleTree = value
    End Set
End Property

''' <summary>
''' Extends the base references with the source handle, adding it only when one is set.
''' </summary>
Public Overrides Function References() As RepositoryObjectHandleCollection
    Dim result As RepositoryObjectHandleCollection = MyBase.References()

    If _sourceHandle IsNot Nothing Then
        result.Add(_sourceHandle)
    End If

    Return result
End Function
#End Region

#Region "Public Methods"

''' <summary>
''' Order matters: the tree is copied and remapped, then the handle is redirected, and only then is
''' the clone persisted, so the kin identifier is computed from the final tree and source.
''' </summary>
Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
    Dim result As RuleTreeDiscoveryModelRepositoryObject = CType(MyBase.Clone(), RuleTreeDiscoveryModelRepositoryObject)

    result.Description = context.DescriptionMapping(Me)

    ' The clone gets its own tree so that the remapping below leaves the original object's rules
    ' untouched.
    result.RuleTree = Me.RuleTree.DeepClone()

    '    Change the data source of the unmapped sources to that specified in the mapping
    For Each m As DataSourceMapping In context.DataSourceMappings
        ' Sources reports one entry whose Source is Nothing, so only the first mapping with a null
        ' Source is applied and any later ones are ignored.
        If m.Source Is Nothing Then
            result.RuleTree.MapAnsiSources(m.ObjectMappings)
            Exit For
        End If
    Next

    ' Points the clone at the handle the context gives for the clone of the source object, instead
    ' of the original source.
    result.SourceHandle = context.CloneClonedObjectHandle(Me.SourceHandle)

    result.Persist()

    ' Registers the pair so that objects cloned later that reference this one can be redirected to
    ' the clone.
    context.AddClonedObject(Me, result)

    Return result
End Function
#End Region

#Region "Interface Implementations"

#Region "IReferencesMap"
''' <summary>
''' Unlike References, this returns only the source handle, without the base-class references.
''' </summary>
Public Function IReferencesMapReferences() As RepositoryObjectHandleCollection Implements IReferencesMap.References
    Return New RepositoryObjectHandleCollection(Me.SourceHandle)
End Function
#End Region

#Region "IDataSourceMap"
<System.Xml.Serialization.XmlIgnore()> _
Public ReadOnly Property Sources() As List(Of DataSourceMapSource) Implements IDataSourceMap.Sources
    Get
        ' A single entry with no source collects the ANSI objects of the whole tree;
        ' CloneAndExecute looks for this null-source entry when remapping.
        Dim ds As New DataSourceMapSource(Nothing)
        RuleTree.GetAnsiSources(ds.Objects)

        Dim result As New List(Of DataSourceMapSource)
        result.Add(ds)

        Return result
    End Get
End Property
#End Region

#End Region

#Region "Overrides"
Public Overrides Sub Persist()
    ' The identifier is recomputed on every persist, so changes to the tree or the source are
    ' reflected in it.
    Me.KinIdentifier = calculateKinString()

    MyBase.Persist()
End Sub

''' <summary>
''' Two models give the same result when their source kin identifiers match and their leaf path
''' conditions render to the same set of SQL strings, in any order. For example, leaves with path
''' conditions B and A both sort to the WHERE A statement followed by the WHERE B statement.
''' </summary>
Private Function calculateKinString() As String
    Try
        Dim sb As New Text.StringBuilder


        ' The empty table serves only to let SelectSqlStatement render text; the kin string
        ' depends on the conditions, not on any data.
        Dim dummy As New DataTableDataSource(New DataTable)

        Dim leaves As New List(Of RuleTreeRule)
        getLeaves(Me.RuleTree.Rules, leaves)

        Dim exprs As New List(Of String)
        For Each Leaf As RuleTreeRule In leaves
            Dim ss As New SelectSqlStatement(dummy)
            ss.WhereClause = Leaf.RulePathExpression
            exprs.Add(ss.ToString)
        Next
        ' Sorting removes any dependence on the order of branches in the tree.
        exprs.Sort()

        sb.Append(SourceHandle.KinIdentifier)
        For Each s As String In exprs
            sb.Append(s)
        Next

        Dim result As String = RepositoryObject.GenerateKinIdByHash(sb.ToString)

        Return result

    Catch ex As Exception
        Return Me.KinIdentifier
    End Try
End Function


''' <summary>
''' A leaf is a rule with no child rules; leaves are appended depth-first, in collection order.
''' </summary>
Private Sub getLeaves(ByVal rc As RuleTreeRuleCollection, ByVal leaves As List(Of RuleTreeRule))
    For Each rule As RuleTreeRule In rc
        If rule.Rules.Count = 0 Then
            leaves.Add(rule)
        Else
            getLeaves(rule.Rules, leaves)
        End If
    Next
End Sub
#End Region

End Class

''' <summary>
''' Its result is a separate CompactDataSetRepositoryObject that is created by Execute, referenced
''' through ResultHandle and loaded lazily by InnerResult.
''' </summary>
<Obsolete()> _
Public Class RuleTreeDiscoveryModelResultRepositoryObject
    Inherits RepositoryObject
    Implements IRepositoryObjectResult

#Region "Private Members"

Private _sourceHandle As RepositoryObjectHandle
''' <summary>
''' Cache for the source result object, cleared whenever SourceHandle is assigned.
''' </summary>
Private _sourceSetObject As IRepositoryObjectResult
Private _ruleTree As New RuleTree
Private _resHandle As RepositoryObjectHandle
Private _innerResult As CompactDataSetRepositoryObject

#End Region

#Region "Constructors"
Public Sub New()
    MyBase.New()
End Sub

Public Sub New(ByVal sourceHandle As RepositoryObjectHandle)
    Me.New()

    _sourceHandle = sourceHandle
End Sub

Public IncludeRuleIdentifier As Boolean

#End Region

#Region "Public Properties"

Public Property SourceHandle() As RepositoryObjectHandle
    Get
        Return _sourceHandle
    End Get
    Set(ByVal value As RepositoryObjectHandle)
        _sourceHandle = Value

        _sourceSetObject = Nothing
    End Set
End Property

Public ReadOnly Property SourceSet() As DataTable
    Get
        If _sourceSetObject Is Nothing Then
            _sourceSetObject = CType(Repository.TryGetObject(Me.SourceHandle), IRepositoryObjectResult)
        End If

        ' Throws if the source cannot be resolved, because the cached value is then Nothing.
        Return _sourceSetObject.Result
    End Get
End Property

Public Property RuleTree() As RuleTree
    Get
        Return _ruleTree
    End Get
    Set(ByVal value As RuleTree)
        _ruleTree = Value
    End Set
End Property

Public Overrides Function References() As RepositoryObjectHandleCollection
    Dim result As RepositoryObjectHandleCollection = MyBase.References()

    If _sourceHandle IsNot Nothing Then
        result.Add(_sourceHandle)
    End If

    Return result
End Function

Public Property ResultHandle() As RepositoryObjectHandle
    Get
        Return _resHandle
    End Get
    Set(ByVal value As RepositoryObjectHandle)
        _resHandle = Value
    End Set
End Property

Protected Property InnerResult() As CompactDataSetRepositoryObject
    Get
        ' Loads from the repository only when nothing is cached and a handle exists; before
        ' Execute both are empty and Nothing is returned.
        If _innerResult Is Nothing AndAlso ResultHandle IsNot Nothing Then
            _innerResult = CType(Repository.GetObject(ResultHandle), CompactDataSetRepositoryObject)
        End If
        Return _innerResult
    End Get
    Set(ByVal value As CompactDataSetRepositoryObject)
        _innerResult = value
    End Set
End Property

Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
    Get
        Try

            ' Any exception, including a Nothing InnerResult, yields Nothing instead of
            ' propagating.
            Return InnerResult.Result

        Catch ex As Exception
            Return Nothing
        End Try
    End Get
End Property

Public ReadOnly Property ResultContainer() As RepositoryObject Implements IRepositoryObjectResult.ResultContainer
    Get
        Return InnerResult
    End Get
End Property
#End Region

#Region "Public Methods"

Public Sub Execute()
    Try
        ' DirectCast throws if the source object does not implement IRepositoryObjectResult.
        Dim dt As DataTable = DirectCast(Repository.GetObject(SourceHandle), IRepositoryObjectResult).Result

        ' IncludeRuleIdentifier is passed straight to the rule tree's export.
        Dim resultDt As DataTable = RuleTree.ExportRows(dt, IncludeRuleIdentifier)

        Dim ds As New DataSet
        ds.Tables.Add(resultDt)

        ' InnerResult must be assigned before the handle, because the handle is built from it, and
        ' both must exist before Persist stores them.
        InnerResult = New CompactDataSetRepositoryObject(ds, Me)
        ResultHandle = New RepositoryObjectHandle(InnerResult)

        Persist()
    Catch ex As Exception
        Throw
    End Try
End Sub

Public Overrides Sub Persist()
    ' The result object and this object are persisted in one call.
    Dim objectsToStore As New RepositoryObjectCollection(Me.InnerResult, Me)
    Repository.Persist(objectsToStore)
End Sub
#End Region

End Class


''' <summary>
''' Calculate receives either a whole DataTable or a filtered DataView, and subclasses tell the two
''' apart to produce totals or subset values.
''' </summary>
<Serializable()> _
Public MustInherit Class RuleTreeDataAggregate
    Implements ICloneable

    Private _formatString As String

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Routes ICloneable through DeepClone so that any subclass override is used.
        Return DeepClone()
    End Function

    Public MustOverride Function Calculate(ByVal sourceObject As Object) As Object
    Public Property FormatString() As String
        Get
            Return _formatString
        End Get
        Set(ByVal value As String)
            _formatString = value
        End Set
    End Property

    Public Overridable Function DeepClone() As RuleTreeDataAggregate
        ' A shallow copy; the shown subclasses hold only string fields, so their copies share no
        ' mutable state.
        Return DirectCast(MemberwiseClone(), RuleTreeDataAggregate)
    End Function
End Class

<Serializable()> _
Public Class RuleTreeDataAggregateCollection
    Inherits CollectionBase

    Public Sub Add(ByVal value As RuleTreeDataAggregate)
        ' Nothing is silently ignored rather than stored.
        If value Is Nothing Then Exit Sub

        Me.List.Add(value)
    End Sub
    Public Sub Remove(ByVal value As RuleTreeDataAggregate)
        If value Is Nothing Then Exit Sub

        Me.List.Remove(value)
    End Sub
    Public Function DeepClone() As RuleTreeDataAggregateCollection
        Dim result As New RuleTreeDataAggregateCollection

        For Each item As RuleTreeDataAggregate In Me.List
            ' Each item is copied separately, so the copy shares no aggregate instances with the
            ' original.
            result.Add(item.DeepClone)
        Next

        Return result
    End Function

    Public Overloads Default Property Item(ByVal index As Integer) As RuleTreeDataAggregate
        Get
            Return CType(List(index), RuleTreeDataAggregate)
        End Get
        Set(ByVal Value As RuleTreeDataAggregate)
            list(index) = value
        End Set
    End Property
End Class

<Serializable()> _
Public Class RuleTreeDataRowCountAggregate
    Inherits RuleTreeDataAggregate

    ''' <summary>
    ''' For a DataTable this counts all rows; for a DataView it counts only the rows that pass its
    ''' filter.
    ''' </summary>
    Public Overrides Function Calculate(ByVal sourceObject As Object) As Object
        If TypeOf sourceObject Is DataTable Then
            Return CType(sourceObject, DataTable).Rows.Count
        ElseIf TypeOf sourceObject Is DataView Then
            Return CType(sourceObject, DataView).Count
        Else
            Throw New ArgumentException("Unknown source object type:" & sourceObject.GetType.ToString)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return "Count(*)"
    End Function
End Class

<Serializable()> _
Public MustInherit Class RuleTreeColumnBasedAggregate
    Inherits RuleTreeDataAggregate

    Private _columnName As String
    ''' <summary>
    ''' ColumnName and Aggregate are combined by the subclasses into a Compute expression such as
    ''' Sum(column).
    ''' </summary>
    Property ColumnName() As String
        Get
            Return _columnName
        End Get
        Set(ByVal value As String)
            _columnName = value
        End Set
    End Property

    Private _aggregate As String
    Property Aggregate() As String
        Get
            Return _aggregate
        End Get
        Set(ByVal value As String)
            _aggregate = value
        End Set
    End Property

End Class

<Serializable()> _
Public Class RuleTreeCoverageAggregate
    Inherits RuleTreeDataAggregate
    Implements INormalisedRuleTreeDataAggregate

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal addFormat As Boolean)
        Me.New()
        ' With this format, String.Format shows a value of 0.25 as 25.00%.
        FormatString = "{0:0.00%}"
    End Sub

    ''' <summary>
    ''' A whole table counts as full coverage. For a view, 30 visible rows of a 120-row table give
    ''' 30 / 120 = 0.25, and an empty table gives 0 rather than a division by zero.
    ''' </summary>
    Public Overrides Function Calculate(ByVal sourceObject As Object) As Object
        If TypeOf sourceObject Is DataTable Then
            Return 1.0
        ElseIf TypeOf sourceObject Is DataView Then
            Dim dv As DataView = DirectCast(sourceObject, DataView)
            If dv.Table.Rows.Count = 0 Then
                Return 0
            Else
                Return CDbl(dv.Count) / dv.Table.Rows.Count
            End If
        Else
            Throw New ArgumentException("Unknown source object type:" & sourceObject.GetType.ToString)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return "Coverage"
    End Function

    Public Function IsNormalised() As Boolean Implements INormalisedRuleTreeDataAggregate.IsNormalised
        Return True
    End Function
End Class

<Serializable()> _
Public Class RuleTreeDataColumnAggregateSubSetRatio
    Inherits RuleTreeColumnBasedAggregate
    Implements INormalisedRuleTreeDataAggregate

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal col As String, ByVal func As String)
        ' Array.IndexOf is case-sensitive, so "sum" is rejected while "Sum" is accepted.
        If Array.IndexOf(KnownFunctions, func) < 0 Then
            Throw New ArgumentException("Unknown function " & func)
        End If
        ColumnName = Col
        Aggregate = func
        FormatString = "{0:0.00%}"
    End Sub

    ''' <summary>
    ''' The view's filtered aggregate is divided by the same aggregate over the whole table. For
    ''' example, a filtered Sum of 40 over a total of 160 gives 0.25. A DBNull result on either
    ''' side, or a zero total, gives 0.0.
    ''' </summary>
    Public Overrides Function Calculate(ByVal sourceObject As Object) As Object
        Dim dt As DataTable
        Dim rowFilter As String = Nothing
        If TypeOf sourceObject Is DataTable Then
            Return 1.0
        ElseIf TypeOf sourceObject Is DataView Then
            With CType(sourceObject, DataView)
                dt = .Table
                rowFilter = .RowFilter

                Dim aggExpr As String = Me.aggregateExpression()
                Dim xValue As Object = dt.Compute(aggExpr, rowFilter)
                Dim totalValue As Object = dt.Compute(aggExpr, Nothing)
                If IsDBNull(xValue) OrElse IsDBNull(totalValue) Then Return 0.0
                Dim x As Double = CType(xValue, Double)
                Dim total As Double = CType(totalValue, Double)
                If total = 0 Then Return 0.0
                Return x / total
            End With
        Else
            Throw New ArgumentException("Unknown source object type:" & sourceObject.GetType.ToString)
        End If
    End Function

    Private Function aggregateExpression() As String
        Return Me.Aggregate & "(" & OleTextSqlDialect.GlobalQuoteIdentifier(Me.ColumnName) & ")"
    End Function

    Public Overrides Function ToString() As String
        Return "Ratio " & Me.Aggregate & " (" & Me.ColumnName & ")"
    End Function

    <Xml.Serialization.XmlIgnore()> _
    Public Shared ReadOnly Property KnownFunctions() As String()
        Get
            ' A new array is returned on each call, so changes made by a caller do not affect
            ' later reads.
            Return New String() {"Sum", "Count"}
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> _
    Public Shared ReadOnly Property NormalisedFunctions() As String()
        Get
            Return New String() {"Sum", "Count"}
        End Get
    End Property

    Public Function IsNormalised() As Boolean Implements INormalisedRuleTreeDataAggregate.IsNormalised
        ' With the current lists, every instance built through the validating constructor is
        ' normalised; an instance built with the parameterless constructor has no Aggregate and
        ' returns False.
        Return Array.IndexOf(NormalisedFunctions, Me.Aggregate) >= 0
    End Function

End Class


<Serializable()> _
Public Class RuleTreeDataColumnAggregate
    Inherits RuleTreeColumnBasedAggregate

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal col As String, ByVal func As String)
        If Array.IndexOf(KnownFunctions, func) < 0 Then
            Throw New ArgumentException("Unknown function " & func)
        End If
        ColumnName = Col
        Aggregate = func
    End Sub

    ''' <summary>
    ''' A DataTable is aggregated without a filter, while a DataView uses its RowFilter. The raw
    ''' Compute value is returned, so it may be DBNull, for example a Sum over no matching rows.
    ''' </summary>
    Public Overrides Function Calculate(ByVal sourceObject As Object) As Object
        Dim dt As DataTable
        Dim rowFilter As String = Nothing

        If TypeOf sourceObject Is DataTable Then
            dt = sourceObject
        ElseIf TypeOf sourceObject Is DataView Then
            With CType(sourceObject, DataView)
                dt = .Table
                rowFilter = .RowFilter
            End With
        Else
            Throw New ArgumentException("Unknown source object type:" & sourceObject.GetType.ToString)
        End If

        Return dt.Compute(Me.aggregateExpression(), rowFilter)
    End Function

    Private Function aggregateExpression() As String
        Return Me.Aggregate & "(" & OleTextSqlDialect.GlobalQuoteIdentifier(Me.ColumnName) & ")"
    End Function

    Public Overrides Function ToString() As String
        Return Me.Aggregate & " (" & Me.ColumnName & ")"
    End Function

    <Xml.Serialization.XmlIgnore()> _
    Public Shared ReadOnly Property KnownFunctions() As String()
        Get
            ' Unlike the ratio class, the accepted functions come from DatasetHelper's shared
            ' list.
            Return DatasetHelper.KnownDataTableAggregateFunctions
        End Get
    End Property

End Class
