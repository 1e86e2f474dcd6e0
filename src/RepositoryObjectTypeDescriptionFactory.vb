''' <summary>
''' Turns a repository object, or its type, into a display label. It tests the type against a fixed
''' list of cached Type values and returns the label of the first one that matches. A match means
''' the type is that class or derives from it, so for any type matching several entries the order of
''' the checks decides the label. For example, the Aggregate Drilldown, Model Execution and Table
''' Snapshot checks sit ahead of Aggregate and Data Source Command. A type matching no entry raises
''' ArgumentException naming the type. IsClassOrSubclassOf adds the identity test because
''' Type.IsSubclassOf returns False when both types are the same class.
''' </summary>
Public Class RepositoryObjectTypeDescriptionFactory

    Private Shared _ds As Type = GetType(DataSource)
    Private Shared _encChallenge As Type = GetType(RepositoryPassphraseChallenge)
    Private shared _cmd as Type = GetType(DataSourceCommandBase)
    Private shared _f as Type = GetType(RepositoryFolder)
    Private shared _anDs as Type = GetType(AnonimousDataset)
    Private shared _agg as Type = GetType(DataSourceAggregate)
    Private shared _drill as Type = GetType(DataSourceAggregateDrilldown)
    Private shared _annot as type = GetType(AnnotationRepositoryObject)
    Private shared _comp as Type = GetType(DatasetComparison)
    Private shared _compRes as type = GetType(DatasetComparisonResultSetRepositoryObject)
    Private shared _chart As Type = GetType(DatasetChartRepositoryObject)
    private shared _ruleDiscoveryModel as type = GetType(RuleTreeDiscoveryModelRepositoryObject)
    private shared _dataSourceRuleTreeExecution as type = GetType(DataSourceRuleTreeCommand)
    private shared _dataSourceSnapshot as type = GetType(DataSourceSnapshotCommand)

    Public Shared Function TypeDescription(ByVal ro As RepositoryObject) As String
        Return TypeDescription(ro.GetType)
    End Function

    Public Shared Function TypeDescription(ByVal t As Type) As String
        If IsClassOrSubclassOf(t, _ds) Then
            Return "Data Source"
        End If
        If IsClassOrSubclassOf(t, _encChallenge) Then
            Return "Repository Password"
        End If
        If IsClassOrSubclassOf(t, _drill) Then
            Return "Aggregate Drilldown"
        End If
        If IsClassOrSubclassOf(t, _agg) Then
            Return "Aggregate"
        End If
        If IsClassOrSubclassOf(t, _dataSourceRuleTreeExecution) Then
            Return "Model Execution"
        End If
        If IsClassOrSubclassOf(t, _dataSourceSnapshot) Then
            Return "Table Snapshot"
        End If
        If IsClassOrSubclassOf(t, _cmd) Then
            Return "Data Source Command"
        End If
        If IsClassOrSubclassOf(t, _f) Then
            Return "Folder"
        End If
        If IsClassOrSubclassOf(t, _anDs) Then
            Return "Anonimous Dataset"
        End If
        If IsClassOrSubclassOf(t, _annot) Then
            Return "Annotation"
        End If
        If IsClassOrSubclassOf(t, _comp) Then
            Return "Comparison"
        End If
        If IsClassOrSubclassOf(t, _compRes) Then
            Return "Comparison Result"
        End If
        If IsClassOrSubclassOf(t, _chart) Then
            Return "Chart"
        End If
        If IsClassOrSubclassOf(t, _ruleDiscoveryModel) Then
            Return "Rule Discovery Model"
        End If
        Throw new ArgumentException("Unknown class type " & t.name)
    End Function

    Public Shared Function IsClassOrSubclassOf(ByVal instanceType As Type, ByVal ancestor As Type) As Boolean
        If instanceType IsNot ancestor AndAlso Not instanceType.IsSubclassOf(ancestor) Then Return False
        Return True
    End Function

End Class
