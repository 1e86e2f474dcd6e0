''' <summary>
''' Keeps one DataView per rule, keyed by the rule's Identifier and built by the rule from the
''' source object's result table. GetDataView builds a view on a cache miss, and TryGetDataView and
''' RuleRowCount wrap it, returning Nothing or -1 on failure. Replacing the source object or the
''' rule tree empties the whole cache. A rule edit evicts only that rule, its descendants and the
''' RuleTreeElseRule entries among its siblings.
''' </summary>
Public Class RuleTreeDataViewController

    Private _sourceObject As RepositoryObject
    Private _ruleTree As Replay.RuleTree
    Private _dt As DataTable
    ''' <summary>
    ''' Maps a rule Identifier to its built view, so two rules with the same identifier would share
    ''' one entry.
    ''' </summary>
    Private _ruleDataViews As New Dictionary(Of String, DataView)

    Public Sub New(ByVal ro As RepositoryObject, ByVal rt As RuleTree)
        SourceObject = ro
        RuleTree = rt
    End Sub

    Public Property SourceObject() As RepositoryObject
        Get
            Return _sourceObject
        End Get
        Set(ByVal value As RepositoryObject)
            _sourceObject = value
            _ruleDataViews.Clear()
        End Set
    End Property

    Public Property RuleTree() As Replay.RuleTree
        Get
            Return _ruleTree
        End Get
        Set(ByVal value As Replay.RuleTree)
            _ruleTree = value
            _ruleDataViews.Clear()
        End Set
    End Property

    Public ReadOnly Property DataTable() As DataTable
        Get
            ' The source object must implement IRepositoryObjectResult, or the cast throws and
            ' that exception reaches GetDataView's callers.
            Return CType(_sourceObject, IRepositoryObjectResult).Result
        End Get
    End Property

    Public Function GetDataView(ByVal rule As RuleTreeRule) As DataView
        Dim dv As DataView = Nothing
        ' On a miss the view is built from the current result table; if rule.DataView throws,
        ' nothing is cached and the next call tries again.
        If Not _ruleDataViews.TryGetValue(rule.Identifier, dv) Then
            dv = rule.DataView(DataTable)
            _ruleDataViews.Add(rule.Identifier, dv)
        End If
        Return dv
    End Function

    Public Function TryGetDataView(ByVal rule As RuleTreeRule) As DataView
        Try
            Return GetDataView(rule)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function RuleRowCount(ByVal r As RuleTreeRule) As Integer
        Try
            Return GetDataView(r).Count
        Catch ex As Exception
            ' -1 tells a rule whose view could not be built apart from one that matches zero rows.
            Return -1
        End Try
    End Function

    Public Sub RuleChanged(ByVal rule As Replay.RuleTreeRule)
        ' A Nothing rule cannot be narrowed down, so every cached view is dropped.
        If rule Is Nothing Then
            Clear()
        Else
            deleteRuleAndChildViews(rule)
            deleteDependentSiblingViews(rule.Siblings)
        End If
    End Sub

    Public Sub RuleCollectionChanged(ByVal rules As Replay.RuleTreeRuleCollection)
        deleteDependentSiblingViews(rules)
    End Sub

    Public Sub Clear()
        _ruleDataViews.Clear()
    End Sub

    Private Sub deleteDependentSiblingViews(ByVal rules As Replay.RuleTreeRuleCollection)
        Try
            For Each r As RuleTreeRule In rules
                ' Only else-rule entries are evicted here; the other siblings keep their cached
                ' views.
                If TypeOf r Is RuleTreeElseRule Then
                    deleteRuleAndChildViews(r)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub deleteRuleAndChildViews(ByVal ruleId As String)
        Try
            Dim r As RuleTreeRule = RuleTree.FindRule(ruleId)
            deleteRuleAndChildViews(r)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub deleteRuleAndChildViews(ByVal rule As Replay.RuleTreeRule)
        Try
            _ruleDataViews.Remove(rule.Identifier)
            ' Recurses depth-first through rule.Rules so every descendant's view is evicted;
            ' Remove on an absent key just returns False.
            For Each r As RuleTreeRule In rule.Rules
                _ruleDataViews.Remove(r.Identifier)
                deleteRuleAndChildViews(r)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
