''' <summary>
''' Keeps a lazily loaded, cached tree of database metadata for one data source, while subclasses
''' supply the actual lookups. The root level comes from the parameterless GetAnsiMetaData, on the
''' first MetaData call or on Refresh. Each child level comes from the overload that takes a parent
''' node, and the result is stored in MetaDataCache, keyed by the parent's ToString. The grouping
''' helpers ObjectTopLevel, SchemaTopLevel and CatalogTopLevel let a subclass read every table in
''' one pass and pre-fill the cache for the intermediate levels, so later MetaData calls for those
''' levels are answered from the cache without reaching the subclass. NativeTypeNameDescFromRow
''' formats a column type with its size for display.
''' </summary>
Public MustInherit Class DataSourceMetaDataCachingProvider
    Public DataSource As DataSource
    Protected MetaDataRoot As AnsiMetaDataObjectCollection
    ''' <summary>
    ''' Maps a parent node's ToString to its children; a Nothing value records that the parent has
    ''' no children, so it is not queried again.
    ''' </summary>
    Protected MetaDataCache As New System.Collections.Generic.Dictionary(Of String, AnsiMetaDataObjectCollection)

    Protected Sub New(ByVal ds As DataSource)
        DataSource = ds
    End Sub

    ''' <summary>
    ''' Returns the top level of the tree; Refresh calls it after clearing the cache.
    ''' </summary>
    Protected MustOverride Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
    ''' <summary>
    ''' Returns the children of the given node; a subclass may return Nothing for levels it does not
    ''' support or whose children the grouping helpers already cached.
    ''' </summary>
    Protected MustOverride Function GetAnsiMetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection

    ''' <summary>
    ''' Raised after each Refresh, once the cache is emptied and the new root is in place.
    ''' </summary>
    Public Event AfterRefresh()

    Public Sub Refresh()
        ' Clearing first matters: the grouping helpers use Dictionary.Add on MetaDataCache, which
        ' throws if a key from an earlier load is still present.
        MetaDataCache.Clear()
        MetaDataRoot = GetAnsiMetaData()
        RaiseEvent AfterRefresh()
    End Sub

    Public Function MetaData() As AnsiMetaDataObjectCollection
        ' The root loads on first use; an empty collection is kept as it is, so only a Nothing
        ' result triggers another load on the next call.
        If MetaDataRoot Is Nothing Then
            Refresh()
        End If

        Return MetaDataRoot
    End Function

    Public Function MetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        ' Columns are leaves, so they return Nothing without consulting the cache or the subclass.
        If amd.ObjectType = AnsiMetaDataObject.Level.Column Then
            Return Nothing
        End If

        Dim amdc As AnsiMetaDataObjectCollection
        ' A hit may be a Nothing entry, meaning the parent was looked up before and had no
        ' children.
        If MetaDataCache.ContainsKey(amd.ToString) Then
            amdc = MetaDataCache(amd.ToString)
        Else
            amdc = GetAnsiMetaData(amd)
            ' An empty result is stored as Nothing so callers see a single "no children" value;
            ' for example, a schema with zero tables caches Nothing and returns it on every later
            ' call.
            If Not amdc Is Nothing AndAlso amdc.Count = 0 Then
                amdc = Nothing
            End If
            MetaDataCache.Add(amd.ToString, amdc)
        End If

        Return amdc
    End Function

    ''' <summary>
    ''' Flat layout: every object becomes a direct child of the root, and nothing is added to the
    ''' cache.
    ''' </summary>
    Protected Function ObjectTopLevel(ByVal allTabs As System.Collections.Generic.List(Of AnsiMetaDataObject)) As AnsiMetaDataObjectCollection
        Dim amdc As New AnsiMetaDataObjectCollection
        Dim amd As AnsiMetaDataObject
        For Each amd In allTabs
            amdc.Add(amd)
        Next

        Return amdc
    End Function

    ''' <summary>
    ''' Two-level layout: the root lists one new node per distinct schema, and each schema's objects
    ''' go straight into MetaDataCache under that node's ToString.
    ''' </summary>
    Protected Function SchemaTopLevel(ByVal allTabs As System.Collections.Generic.List(Of AnsiMetaDataObject)) As AnsiMetaDataObjectCollection
        ' divert the tabs into seperate schema
        Dim schemas As New Dictionary(Of String, AnsiMetaDataObjectCollection)
        Dim lvl1 As AnsiMetaDataObjectCollection
        For Each amd As AnsiMetaDataObject In allTabs
            ' Objects whose schema is empty or Nothing are left out of the tree, because VB string
            ' comparison treats Nothing as equal to "".
            If amd.Schema <> "" Then
                lvl1 = Nothing
                ' The schema's bucket is found or created here, so each schema appears once
                ' however many objects share it.
                If Not schemas.TryGetValue(amd.Schema, lvl1) Then
                    lvl1 = New AnsiMetaDataObjectCollection
                    schemas.Add(amd.Schema, lvl1)
                End If
                lvl1.Add(amd)
            End If
        Next

        ' build a list of the schemas
        Dim wb As New AnsiMetaDataObjectCollection
        Dim schema1 As AnsiMetaDataObject
        For Each sn As String In schemas.Keys
            schema1 = New AnsiMetaDataObject
            schema1.Schema = sn
            wb.Add(schema1)
            ' A later MetaData call for this node, handed back by a caller, is answered from this
            ' entry.
            MetaDataCache.Add(schema1.ToString, schemas(sn))
        Next

        Return wb
    End Function

    ''' <summary>
    ''' Three-level layout: catalogs form the root, and each catalog's schemas and each schema's
    ''' objects are pre-cached. For example, objects c1.s1.t1, c1.s2.t2 and c2.s1.t3 give a root of
    ''' c1 and c2, a cache entry for c1 holding s1 and s2, one for c2 holding s1, and one entry per
    ''' catalog-schema pair holding its tables.
    ''' </summary>
    Protected Function CatalogTopLevel(ByVal allTabs As System.Collections.Generic.List(Of AnsiMetaDataObject)) As AnsiMetaDataObjectCollection
        ' divert the tabs into seperate catalog
        Dim catalogs As New Dictionary(Of String, Dictionary(Of String, AnsiMetaDataObjectCollection))
        Dim lvl1 As Dictionary(Of String, AnsiMetaDataObjectCollection)
        Dim lvl2 As AnsiMetaDataObjectCollection
        For Each amd As AnsiMetaDataObject In allTabs
            ' Unlike SchemaTopLevel, no object is skipped here: empty catalog or schema values
            ' still form their own group.
            lvl1 = Nothing
            If Not catalogs.TryGetValue(amd.Catalog, lvl1) Then
                lvl1 = New Dictionary(Of String, AnsiMetaDataObjectCollection)
                catalogs.Add(amd.Catalog, lvl1)
            End If
            lvl2 = Nothing
            If Not lvl1.TryGetValue(amd.Schema, lvl2) Then
                lvl2 = New AnsiMetaDataObjectCollection
                lvl1.Add(amd.Schema, lvl2)
            End If
            lvl2.Add(amd)
        Next

        ' build a list of the catalogs
        Dim wb As New AnsiMetaDataObjectCollection
        Dim catalog1, schema1 As AnsiMetaDataObject
        Dim wb2 As AnsiMetaDataObjectCollection
        For Each cn As String In catalogs.Keys
            catalog1 = New AnsiMetaDataObject
            catalog1.Catalog = cn
            wb.Add(catalog1)

            wb2 = New AnsiMetaDataObjectCollection
            Dim lvl2a As Dictionary(Of String, AnsiMetaDataObjectCollection) = catalogs(cn)
            For Each sn As String In lvl2a.Keys
                schema1 = New AnsiMetaDataObject
                ' The schema node carries its catalog as well, so the node a caller later passes
                ' back names both, and its tables are cached under that node's ToString.
                schema1.Catalog = cn
                schema1.Schema = sn
                wb2.Add(schema1)
                MetaDataCache.Add(schema1.ToString, lvl2a(sn))
            Next

            ' The catalog's own entry is added after its schemas and holds the schema nodes built
            ' in the inner loop.
            MetaDataCache.Add(catalog1.ToString, wb2)
        Next

        Return wb
    End Function

    ''' <summary>
    ''' Formats a native type name with its size for display. For example, "NUMERIC" with precision
    ''' 10 and scale 2 gives "NUMERIC(10,2)", and "VARCHAR" with null precision and scale and a
    ''' length of 50 gives "VARCHAR(50)".
    ''' </summary>
    Public Function NativeTypeNameDescFromRow(ByVal nativeType As Object, ByVal nativePrecision As Object, ByVal nativeScale As Object, ByVal nativeCharLength As Object) As String
        ' strip off unnecessary stuff:
        Dim nt1, nt As String
        nt = CStr(nativeType)

        ' Matching uses the upper-cased copy, but the returned name keeps its original case.
        nt1 = nt.ToUpper

        ' Names found exactly in this list never get a size suffix; Static builds the array once
        ' per instance instead of on every call.
        Static noArgSuffixes() As String = {"COUNTER", "LONG", "BLOB", "CLOB", "NLOB", "INTEGER", "INT", "INT16", "INT32", "INT64", "INT128", "BIGINT", "SMALLINT", "FLOAT", "CURRENCY", "REAL", "DOUBLE"}
        If Array.IndexOf(noArgSuffixes, nt1) >= 0 Then
            Return nt
        End If
        ' Any name containing these words also comes back bare, e.g. "DATETIME" or "TIMESTAMP WITH
        ' TIME ZONE".
        If nt1.Contains("DATE") Then
            Return nt
        End If
        If nt1.Contains("LONG") Then
            Return nt
        End If
        If nt1.Contains("INTEGER") Then
            Return nt
        End If
        If nt1.Contains("DOUBLE") Then
            Return nt
        End If
        If nt1.Contains("TIMESTAMP") Then
            Return nt
        End If

        Dim nativePrecision2, nativeScale2, nativeCharLength2 As Integer

        ' DBNull becomes -1, so the checks below treat a missing value like zero; other values are
        ' converted to Integer implicitly.
        If nativePrecision Is System.DBNull.Value Then
            nativePrecision2 = -1
        Else
            nativePrecision2 = nativePrecision
        End If
        If nativeScale Is System.DBNull.Value Then
            nativeScale2 = -1
        Else
            nativeScale2 = nativeScale
        End If
        If nativeCharLength Is System.DBNull.Value Then
            nativeCharLength2 = -1
        Else
            nativeCharLength2 = nativeCharLength
        End If

        ' maybe if the precision is v large we shouldn't include them either
        If nativePrecision2 > 1000000000 OrElse nativeCharLength2 > 1000000000 Then
            ' For instance, a character length of 2147483647 gives just the bare name.
            Return nt
        End If

        ' Precision wins over character length, and scale is shown only alongside a precision and
        ' only when it is zero or more, so precision 5 with a null scale gives "X(5)".
        If nativePrecision2 > 0 Then
            If nativeScale2 >= 0 Then
                Return nt + "(" + nativePrecision2.ToString + "," + nativeScale2.ToString + ")"
            Else
                Return nt + "(" + nativePrecision2.ToString + ")"
            End If
        ElseIf nativeCharLength2 > 0 Then
            ' Reached only when the precision is missing or not positive, as for character types.
            Return nt + "(" + nativeCharLength2.ToString + ")"
        Else
            Return nt
        End If
    End Function

End Class




''' <summary>
''' Provider that reads the tree from the standard information_schema views with SQL, starting at
''' the level held in SupportLevel.
''' </summary>
Public Class AnsiInformationSchemaMetaDataCachingProvider
    Inherits DataSourceMetaDataCachingProvider

    ''' <summary>
    ''' Level at which the root starts; the one-argument constructor leaves it at the enum's default
    ''' value.
    ''' </summary>
    Protected SupportLevel As AnsiMetaDataObject.Level

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Public Sub New(ByVal ds As DataSource, ByVal support As AnsiMetaDataObject.Level)
        MyBase.New(ds)
        SupportLevel = support
    End Sub

    Protected Overrides Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
        Dim wb As AnsiMetaDataObjectCollection = Nothing

        Dim amdstart As New AnsiMetaDataObject
        ' The comparisons rely on the Level ordering. A level at or before Catalog roots the tree
        ' at catalogs, one at or before Schema roots it at the schemas of an empty starting node,
        ' and any later level roots it at objects.
        If SupportLevel <= AnsiMetaDataObject.Level.Catalog Then
            wb = SharedGetAnsiCatalogs(DataSource)
        ElseIf SupportLevel <= AnsiMetaDataObject.Level.Schema Then
            wb = SharedGetAnsiSchemas(DataSource, amdstart)
        Else 'AnsiMetaDataObject.Level.Object
            wb = SharedGetAnsiObjects(DataSource, amdstart)
        End If

        MetaDataRoot = wb
        Return wb

    End Function
    Protected Overrides Function GetAnsiMetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        ' Each node's children are one level deeper: a catalog yields its schemas, a schema its
        ' tables and a table its columns.
        Select Case amd.ObjectType
            Case AnsiMetaDataObject.Level.Catalog
                Return SharedGetAnsiSchemas(DataSource, amd)
            Case AnsiMetaDataObject.Level.Schema
                Return SharedGetAnsiObjects(DataSource, amd)
            Case AnsiMetaDataObject.Level.Object
                Return SharedGetAnsiColumns(DataSource, amd)
            Case Else
                Return Nothing 'AnsiMetaDataObject.Level.Column:
        End Select
    End Function

    Public Shared Function SharedGetAnsiCatalogs(ByVal source As DataSource) As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection
            Dim results As DataSet = source.AccessFactory.ExecuteCommand("select distinct(CATALOG_NAME) from information_schema.schemata")
            For Each row As DataRow In results.Tables(0).Rows
                Dim obj As New AnsiMetaDataObject
                ' A null catalog name becomes Nothing rather than DBNull.
                obj.Catalog = If(row.IsNull(0), Nothing, row(0))
                coll.Add(obj)
            Next

            Return coll
        Catch ex As Exception
            ' Each Shared query logs the failure before rethrowing it to the caller.
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Public Shared Function SharedGetAnsiSchemas(ByVal source As DataSource, ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection

            Dim dal As DataAccessFactory = source.AccessFactory
            Dim pParam As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Catalog)
            Dim lang As SqlDialect = source.LanguageFactory
            ' With an empty node, as when the root starts at schemas, no filter is applied and
            ' schemas from every catalog are listed.
            Dim where As String = If(obj.IsEmpty, "", "where " + lang.IsNullOrEqualsValue("TABLE_CATALOG", pParam))
            Dim cmd As String = "select distinct(TABLE_SCHEMA) from information_schema.tables " + where
            Dim params() As IDbDataParameter = {pParam.DataParameter}
            Dim results As DataSet = source.AccessFactory.ExecuteCommand(cmd, params)
            For Each row As DataRow In results.Tables(0).Rows
                ' Each child copies its parent and adds its own name, so it carries the full path
                ' down to itself.
                Dim obj1 As New AnsiMetaDataObject(obj)
                obj1.Catalog = obj.Catalog
                obj1.Schema = If(row.IsNull(0), Nothing, row(0))
                coll.Add(obj1)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Public Shared Function SharedGetAnsiObjects(ByVal source As DataSource, ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection

            Dim dal As DataAccessFactory = source.AccessFactory
            Dim pCatalog As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Catalog)
            Dim pSchema As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Schema)
            Dim lang As SqlDialect = source.LanguageFactory
            ' Both conditions are built by the dialect around the placeholders, and the values
            ' travel as parameters in the same order.
            Dim cmd As String = "select TABLE_NAME from information_schema.tables where " _
                                 + lang.IsNullOrEqualsValue("TABLE_CATALOG", pCatalog) _
                                 + " and " + lang.IsNullOrEqualsValue("TABLE_SCHEMA", pSchema)
            Dim params() As IDbDataParameter = {pCatalog.DataParameter, pSchema.DataParameter}
            Dim results As DataSet = source.AccessFactory.ExecuteCommand(cmd, params)

            For Each row As DataRow In results.Tables(0).Rows
                Dim obj1 As New AnsiMetaDataObject(obj)
                obj1.Object = If(row.IsNull(0), Nothing, row(0))
                coll.Add(obj1)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Public Shared Function SharedGetAnsiColumns(ByVal source As DataSource, ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection

            Dim dal As DataAccessFactory = source.AccessFactory
            Dim pCatalog As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Catalog)
            Dim pSchema As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Schema)
            Dim pobject As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Object)
            Dim lang As SqlDialect = source.LanguageFactory
            Dim cmd As String = "select COLUMN_NAME, DATA_TYPE from information_schema.columns where " _
                                + lang.IsNullOrEqualsValue("TABLE_CATALOG", pCatalog) _
                                + " and " + lang.IsNullOrEqualsValue("TABLE_SCHEMA", pSchema) _
                                + " and TABLE_NAME=" + pobject.CommandToken
            Dim params() As IDbDataParameter = {pCatalog.DataParameter, pSchema.DataParameter, pobject.DataParameter}
            Dim results As DataSet = source.AccessFactory.ExecuteCommand(cmd, params)

            For Each row As DataRow In results.Tables(0).Rows
                Dim obj1 As New AnsiMetaDataObject(obj)
                obj1.Column = row(0)
                ' DATA_TYPE is stored raw, without the size formatting that
                ' NativeTypeNameDescFromRow adds in other providers.
                obj1.DataType = row(1)
                coll.Add(obj1)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

End Class
