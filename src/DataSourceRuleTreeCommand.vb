' Classifies the rows of one table with a rule tree by running a single UNION ALL query: each rule
' marked for export contributes a SELECT of all table columns plus its classification literal in a
' rule_name column, filtered by that rule's path expression. The constructor taking a table
' rewrites the rule columns onto that table through MapTo, and CloneAndExecute remaps a clone to
' another data source before executing and persisting it. Execution errors are logged and kept in
' ErrorText.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Replay.DataSource

''' <summary>
''' runs a decision tree to classify rows
''' </summary>
Public Class DataSourceRuleTreeCommand
    Inherits DataSourceCommandBase
    Implements IRepositoryObjectExecutable

    Public SourceObject As New AnsiMetaDataObject
    Public RuleTree As New RuleTree

    Public Sub New()

        Description = "New Model"
    End Sub

    Public Sub New(ByVal ds As DataSource)

        MyBase.New(ds)

    End Sub

    Public Sub New(ByVal rt As RuleTree)
        Me.RuleTree = rt
        Description = rt.Description
    End Sub


    Public Sub New(ByVal ds As DataSource, ByVal amd As AnsiMetaDataObject, ByVal rt As RuleTree)
        MyBase.New(ds)
        Me.RuleTree = rt
        Description = rt.Description
        SourceObject = amd
        MapTo(amd)
    End Sub

    ''' <summary>
    ''' For each column the rules reference, builds a replacement from amd truncated at column level
    ''' merged with that column, then rewrites the rules through these pairs. Exceptions are logged
    ''' and not rethrown, so construction still completes.
    ''' </summary>
    Private Sub MapTo(ByVal amd As AnsiMetaDataObject)
        Try
            'amd is the column to be mapped
            'classification mapped is the mapped version of the original column mapping objects
            ' classification mapped = old columns with truncation on the new source

            'ansiToBeClassified are the AnsiMetaDataObjects to be mapped from 


            Dim ansiToBeClassified As New List(Of AnsiMetaDataObject)
            Me.RuleTree.Rules.GetAnsiSources(ansiToBeClassified)

            Dim classificationColumnMapping As New List(Of AnsiMetaDataObjectMapping)
            For Each classificationObject As AnsiMetaDataObject In ansiToBeClassified
                Dim classificationMapped As AnsiMetaDataObject = amd.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
                classificationMapped.Merge(classificationObject, AnsiMetaDataObject.Level.Column)
                classificationColumnMapping.Add(New AnsiMetaDataObjectMapping(classificationObject, classificationMapped))
            Next

            Me.RuleTree.Rules.MapAnsiSources(classificationColumnMapping)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Name of the extra output column that holds each row's classification.
    ''' </summary>
    ReadOnly Property RuleClassificationColumnName As String = "rule_name"

    ''' <summary>
    ''' One map source: the table being classified plus every column the rules reference.
    ''' </summary>
    Protected Overrides ReadOnly Property MapDataSources() As List(Of DataSourceMapSource)
        Get


            Dim tableToBeClassifiedMapSource As New DataSourceMapSource(Me.DataSource)

            If SourceObject IsNot Nothing Then
                'this is the table to be classified
                tableToBeClassifiedMapSource.Objects.Add(SourceObject.CloneAndTruncate(AnsiMetaDataObject.Level.Column))
            End If

            'these are the fields invovled in the classification tree
            Me.RuleTree.Rules.GetAnsiSources(tableToBeClassifiedMapSource.Objects)

            Dim MapSources As New List(Of DataSourceMapSource)
            MapSources.Add(tableToBeClassifiedMapSource)
            Return MapSources
        End Get
    End Property

    Private Sub mapObjects(ByVal mappings As List(Of AnsiMetaDataObjectMapping), ByVal rc As RuleTreeRuleCollection)
        Me.RuleTree.Rules.MapAnsiSources(mappings)
    End Sub

    ''' <summary>
    ''' On failure the exception is logged and the clone is returned as far as it got, or Nothing if
    ''' cloning itself failed.
    ''' </summary>
    Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute

        Dim di As DataSourceRuleTreeCommand = Nothing

        Try
            di = Me.Clone
            di.Description = context.DescriptionMapping(Me)
            context.AddClonedObject(New RepositoryObjectHandle(Me), New RepositoryObjectHandle(di))
            di.map(context)

            di.Execute()

            di.Persist()
            Return di

        Catch ex As Exception
            TraceLog.Log(ex)
            Return di
        End Try


    End Function
    ''' <summary>
    ''' Without a matching mapping nothing changes; otherwise the data source, the classified table
    ''' and the rule columns all move to the target.
    ''' </summary>
    Private Sub map(ByVal context As RepositoryObjectExecutionContext)

        Dim mapping As DataSourceMapping = RepositoryObjectMappingHelper.FindMatchingSource(DataSource, context.DataSourceMappings)

        If mapping IsNot Nothing Then
            DataSource = mapping.Target
            RepositoryObjectMappingHelper.MapAnsiObject(SourceObject, AnsiMetaDataObject.Level.Column, mapping.ObjectMappings)
            RuleTree.Rules.MapAnsiSources(mapping.ObjectMappings)
        End If

    End Sub

    Public Overrides Sub Execute()

        Try
            ' A row matched by several exporting rules appears once per rule, since UNION ALL
            ' keeps duplicates.
            Dim unionCmd As New UnionAllSqlStatement(DataSource)

            'add each of the subtree in turn
            addSubSelects(unionCmd, SourceObject.CloneAndTruncate(AnsiMetaDataObject.Level.Column), RuleTree.Rules)

            Me.Execute(unionCmd)

        Catch ex As Exception
            TraceLog.Log(ex)
            ErrorText = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' Walks the tree depth first, adding a rule's SELECT before those of its children; a rule that
    ''' does not export still has its children visited.
    ''' </summary>
    Private Sub addSubSelects(ByVal unionCmd As UnionAllSqlStatement, ByVal source As AnsiMetaDataObject, ByVal rtc As RuleTreeRuleCollection)
        For Each rn As RuleTreeRule In rtc

            If rn.ExportRows Then
                Dim ss As New SelectSqlStatement(DataSource)

                Dim output As AnsiMetaDataObject = source.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
                ' Setting the column to * turns the table reference into an all-columns select for
                ' that table.
                output.Column = "*"

                ss.SelectClause.Add(New SqlMetaDataExpression(output))
                ss.SelectClause.Add(New SqlAliasExpression(New SqlLiteralExpression(rn.ExportClassification), RuleClassificationColumnName))
                ss.From.Add(New SqlMetaDataExpression(SourceObject.CloneAndTruncate(AnsiMetaDataObject.Level.Column)))
                ss.WhereClause = rn.RulePathExpression
                unionCmd.SubSelects.Add(ss)
            End If

            'handle the children
            addSubSelects(unionCmd, source, rn.Rules)
        Next
    End Sub


End Class
