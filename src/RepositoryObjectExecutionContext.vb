''' <summary>
''' Database object mapping table. 
''' </summary>
Public Class RepositoryObjectExecutionContext
    ''' <summary>
    ''' Holds a list of data source remapping, this is used
    ''' when replaying assets through a proxy to point them to a target
    ''' database
    ''' </summary>
    Public DataSourceMappings As New List(Of DataSourceMapping)
    ''' <summary>
    ''' Keyed by the original object's identifier and holding the destination handle. Dictionary.Add
    ''' throws on a duplicate key, so each original can be mapped only once per context.
    ''' </summary>
    Private ClonedObjects As New Dictionary(Of String, RepositoryObjectHandle)
    Public DescriptionMappings As New Dictionary(Of String, String)

    ''' <summary>
    ''' Determines if there is a mapped description for the object
    ''' </summary>
    ''' <param name="original"></param>
    ''' <returns></returns>
    Public Function DescriptionMapping(ByVal original As RepositoryObject) As String
        ' With no mapped description, the object's own description is used.
        If DescriptionMappings.ContainsKey(original.Identifier) Then
            Return DescriptionMappings(original.Identifier)
        End If

        Return original.Description
    End Function

    ''' <summary>
    ''' If the specified handle had a mapping in the existing repository, this
    ''' retrieves it
    ''' </summary>
    ''' <returns>a clone of an existing mapping or nothing</returns>
    Public Function ClonedObjectHandle(ByVal original As RepositoryObjectHandle) As RepositoryObjectHandle
        Return ClonedObjectHandle(original.Identifier)
    End Function

    ''' <summary>
    ''' If the specified handle had a mapping in the existing repository, this
    ''' retrieves it
    ''' </summary>
    ''' <returns>a clone of an existing mapping or nothing</returns>
    Public Function ClonedObjectHandle(ByVal id As String) As RepositoryObjectHandle
        Dim o As RepositoryObjectHandle = Nothing
        ' TryGetValue leaves o as Nothing for an unmapped id, so lookup returns Nothing instead of
        ' throwing.
        ClonedObjects.TryGetValue(id, o)
        Return o
    End Function

    Public Function CloneClonedObjectHandle(ByVal id As String) As RepositoryObjectHandle
        ' The id must already be mapped. An unmapped id gives Nothing here, and Clone then fails.
        Return DirectCast(ClonedObjectHandle(id).Clone(), RepositoryObjectHandle)
    End Function


    ''' <summary>
    ''' Clones the the destination handle
    ''' </summary>
    ''' <param name="original"></param>
    ''' <returns>destination object of previously mapped handle or nothing if this handle has not been mapped</returns>
    Public Function CloneClonedObjectHandle(ByVal original As RepositoryObjectHandle) As RepositoryObjectHandle
        Return DirectCast(ClonedObjectHandle(original).Clone(), RepositoryObjectHandle)
    End Function

    Public Function CloneAndRenameClonedObjectHandle(ByVal orig As RepositoryObjectHandle) As RepositoryObjectHandle
        ' Returns a copy of the mapped destination carrying the source handle's description. For
        ' example, a destination called "Copy of X" comes back as "X".
        Dim copy As RepositoryObjectHandle = DirectCast(ClonedObjectHandle(orig.Identifier).Clone(), RepositoryObjectHandle)
        copy.Description = orig.Description
        Return copy
    End Function

    ''' <summary>
    ''' Adds the objects to the current context (target)
    ''' </summary>
    ''' <param name="original">The source handle</param>
    ''' <param name="copy">The destination (copy) handle</param>
    Public Sub AddClonedObject(ByVal original As Replay.RepositoryObjectHandle, ByVal copy As Replay.RepositoryObjectHandle)
        ' Throws ArgumentException if this original identifier was already added.
        ClonedObjects.Add(original.Identifier, copy)
    End Sub

    Public Sub AddClonedObject(ByVal original As RepositoryObject, ByVal copy As RepositoryObject)
        ClonedObjects.Add(original.Identifier, New RepositoryObjectHandle(copy))
    End Sub

    ''' <summary>
    ''' Deconstructs the copy to null
    ''' </summary>
    ''' <param name="original"></param>
    Public Sub AddNullAction(ByVal original As RepositoryObject)
        ' Maps the original to a handle of itself, so later lookups resolve to the original object
        ' rather than a copy.
        ClonedObjects.Add(original.Identifier, New RepositoryObjectHandle(original))
    End Sub

End Class

''' <summary>
''' Collects all the distinct input and reference data objects and presents them
''' on the UI to let the user select the 
''' </summary>
Public Class DataSourceMapSource
    Private _ds As Replay.DataSource
    Public Objects As New List(Of AnsiMetaDataObject)

    Public Sub New(ByVal ds As Replay.DataSource)
        Me.DataSource = ds
    End Sub
    Public Property DataSource() As Replay.DataSource
        Get
            Return _ds
        End Get
        Set(ByVal Value As Replay.DataSource)
            _ds = Value
        End Set
    End Property
End Class

''' <summary>
''' Represents a user specified mapping on from one data source over to an new one
''' </summary>
Public Class DataSourceMapping
    ''' <summary>
    ''' Original data source
    ''' </summary>
    Public Source As DataSource

    ''' <summary>
    ''' Mapped data source
    ''' </summary>
    Public Target As DataSource

    Public ObjectMappings As New List(Of AnsiMetaDataObjectMapping)

    Public Sub New(ByVal src As DataSource, ByVal tgt As DataSource)
        Source = src
        Target = tgt
    End Sub

    ''' <summary>
    ''' Identity mapping: the data source maps to itself.
    ''' </summary>
    Public Sub New(ByVal ds As DataSource)
        Source = ds
        Target = ds
    End Sub
End Class

Public Class RepositoryObjectMappingHelper

    ''' <summary>
    ''' If the current source data source matches any of the given mappings
    ''' the mapping is replaced.
    ''' </summary>
    ''' <param name="source">IN/OUT data source</param>
    ''' <param name="mappings">List of possible mappings</param>
    Public Shared Sub Map(ByRef source As DataSource, ByVal mappings As List(Of DataSourceMapping))
        ' Source is ByRef. The caller's variable is replaced by the target and left unchanged when
        ' nothing matches.
        Dim match As DataSourceMapping = FindMatchingSource(source, mappings)
        If match IsNot Nothing Then
            source = match.Target
        End If
    End Sub

    Public Shared Function FindMatchingSource(ByVal source As DataSource, ByVal mappings As List(Of DataSourceMapping)) As DataSourceMapping
        For Each m As DataSourceMapping In mappings
            ' A mapping whose Source is Nothing matches only a Nothing data source. Otherwise
            ' Equals decides, and the first matching mapping in list order wins.
            If source Is Nothing And m.Source Is Nothing Then
                'cool
            ElseIf source Is Nothing OrElse Not source.Equals(m.Source) Then
                Continue For
            End If

            'if we reach here we have a match, return it
            Return m
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Only metadata and nested expressions are walked, and other expression types add nothing.
    ''' Nothing here skips duplicates, so the same object can be added more than once.
    ''' </summary>
    Public Shared Sub AddAnsiObjects(ByVal se As SqlExpression, ByVal list As List(Of AnsiMetaDataObject))
        Dim sme As SqlMetaDataExpression = TryCast(se, SqlMetaDataExpression)
        If sme IsNot Nothing Then
            list.Add(sme.MetaData)
        End If

        Dim nse As NestedSqlExpression = TryCast(se, NestedSqlExpression)
        If nse IsNot Nothing Then
            AddAnsiObjects(nse.InnerExpression, list)
        End If
    End Sub

    Public Shared Sub MapAnsiObjects(ByVal se As SqlExpression, ByVal list As List(Of AnsiMetaDataObjectMapping))
        Dim sme As SqlMetaDataExpression = TryCast(se, SqlMetaDataExpression)
        If sme IsNot Nothing Then
            ' The loop does not stop at the first match. Each later mapping is tested against the
            ' already replaced value, so A→B followed by B→C yields C.
            For Each m As AnsiMetaDataObjectMapping In list
                If sme.MetaData.Equals(m.Source) Then
                    ' The target is cloned so the expression never shares an instance with the
                    ' mapping list.
                    sme.MetaData = DirectCast(m.Target.Clone, AnsiMetaDataObject)
                End If
            Next
        End If

        Dim nse As NestedSqlExpression = TryCast(se, NestedSqlExpression)
        If nse IsNot Nothing Then
            MapAnsiObjects(nse.InnerExpression, list)
        End If
    End Sub

    Public Shared Sub MapAnsiObject(ByRef amd As AnsiMetaDataObject, ByVal level As AnsiMetaDataObject.Level, ByVal list As List(Of AnsiMetaDataObjectMapping))
        ' An empty object is first filled from a target truncated to level, and the ordinary
        ' source mapping then runs on that result.
        If amd.IsEmpty Then
            MapNullAnsiObject(amd, level, list)
        End If

        MapAnsiObject(amd, list)
    End Sub

    Public Shared Sub MapNullAnsiObject(ByRef amd As AnsiMetaDataObject, ByVal truncLevel As AnsiMetaDataObject.Level, ByVal list As List(Of AnsiMetaDataObjectMapping))
        For Each m As AnsiMetaDataObjectMapping In list
            ' Mappings without a target cannot supply a value.
            If m.Target Is Nothing Then Continue For
            ' Only targets at least as deep as truncLevel qualify. The last qualifying target that
            ' stays non-empty after truncation wins.
            If m.Target.ObjectType >= truncLevel Then
                Dim tmp As AnsiMetaDataObject = m.Target.CloneAndTruncate(truncLevel)
                If Not tmp.IsEmpty Then
                    amd = tmp
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' amd must not be Nothing, since Equals is called on it. Matches chain in list order as in
    ''' MapAnsiObjects.
    ''' </summary>
    Public Shared Sub MapAnsiObject(ByRef amd As AnsiMetaDataObject, ByVal list As List(Of AnsiMetaDataObjectMapping))
        For Each m As AnsiMetaDataObjectMapping In list
            If amd.Equals(m.Source) Then
                amd = DirectCast(m.Target.Clone, AnsiMetaDataObject)
            End If
        Next
    End Sub
End Class


''' <summary>
''' Maps a clone
''' </summary>
Public Class RepositoryObjectMapping
    Public Source As RepositoryObjectHandle
    Public Target As RepositoryObjectHandle
End Class

''' <summary>
''' Represents a mapping from one object to another 
''' </summary>
Public Class AnsiMetaDataObjectMapping
    Public Source As AnsiMetaDataObject
    Public Target As AnsiMetaDataObject

    Public Sub New(ByVal source As AnsiMetaDataObject, ByVal target As AnsiMetaDataObject)
        Me.Source = source
        Me.Target = target
    End Sub
End Class
