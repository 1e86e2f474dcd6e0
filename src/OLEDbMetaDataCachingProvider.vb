''' <summary>
''' Builds the metadata tree for an OLE DB connection from its schema rowsets instead of SQL.
''' GetRoot reads every table and view in one pass. It then picks a catalog, schema or flat layout,
''' depending on whether all of them carry a catalog or schema name, and lets the base-class
''' grouping helpers pre-fill the cache for the intermediate levels. Only table-level nodes are ever
''' asked for children here, through GetColumns. Each method opens its own connection and closes it
''' in Finally.
''' </summary>
Public Class OLEDbMetaDataCachingProvider
    Inherits DataSourceMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Protected Overrides Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
        Return GetRoot()
    End Function

    ''' <summary>
    ''' Catalog and schema nodes need no lookup because the grouping helpers already cached their
    ''' children, so MetaData answers them before reaching this method.
    ''' </summary>
    Protected Overrides Function GetAnsiMetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Select Case amd.ObjectType
            Case AnsiMetaDataObject.Level.Object
                Return GetColumns(amd)
            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetRoot() As AnsiMetaDataObjectCollection
        ' Each flag stays True only if every object read has a non-empty catalog (one) or schema
        ' (two); with no rows at all, both stay True and the catalog layout yields an empty root.
        Dim one As Boolean = True, two As Boolean = True
        Dim cn As IDbConnection = Nothing
        Try
            cn = DataSource.AccessFactory.OpenConnection

            ' get all the objects first...
            Dim allTabs As New System.Collections.Generic.List(Of AnsiMetaDataObject)
            Dim restrictions() As Object
            Dim schemas() As String = {"TABLE", "VIEW"}
            Dim catalogCol, schemaCol, tableCol As DataColumn
            Dim tabs As DataTable
            For Each restriction As String In schemas
                ' The fourth Tables restriction is the table type, so each pass fetches only
                ' tables or only views.
                restrictions = New Object() {Nothing, Nothing, Nothing, restriction}
                tabs = CType(cn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, restrictions)
                catalogCol = tabs.Columns("TABLE_CATALOG")
                schemaCol = tabs.Columns("TABLE_SCHEMA")
                tableCol = tabs.Columns("TABLE_NAME")
                Dim newamd As AnsiMetaDataObject
                For Each row As DataRow In tabs.Rows
                    newamd = New AnsiMetaDataObject
                    If Not row.IsNull(catalogCol) Then newamd.Catalog = row(catalogCol)
                    If Not row.IsNull(schemaCol) Then newamd.Schema = row(schemaCol)
                    If Not row.IsNull(tableCol) Then newamd.Object = row(tableCol)
                    newamd.Normalise()
                    allTabs.Add(newamd)
                    ' A single object without a catalog is enough to fall back to schema grouping,
                    ' and if one also lacks a schema, the root becomes a flat list.
                    one = one AndAlso newamd.Catalog <> ""
                    two = two AndAlso newamd.Schema <> ""
                Next
            Next

            Dim wb As AnsiMetaDataObjectCollection
            If one Then ' multi-catalog
                wb = CatalogTopLevel(allTabs)
            ElseIf two Then
                wb = SchemaTopLevel(allTabs)
            Else
                wb = ObjectTopLevel(allTabs)
            End If

            Return wb
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        Finally
            If cn IsNot Nothing Then
                cn.Close()
            End If
        End Try

    End Function

    Public Function GetColumns(ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Dim cn As System.Data.IDbConnection = Nothing
        Try
            cn = DataSource.AccessFactory.OpenConnection

            ' Restricts the rowset to the parent's catalog, schema and table and leaves the column
            ' name open.
            Dim restrictions() As Object = {obj.Catalog, obj.Schema, obj.Object, Nothing}
            Dim tabs As DataTable = CType(cn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, restrictions)
            Dim table As DataColumn = tabs.Columns("TABLE_NAME")
            Dim column As DataColumn = tabs.Columns("COLUMN_NAME")
            Dim datatypeS As DataColumn = tabs.Columns("TYPE_NAME")
            Dim columns As New AnsiMetaDataObjectCollection
            Dim newamd As AnsiMetaDataObject
            For Each row As DataRow In tabs.Rows
                newamd = New AnsiMetaDataObject(obj)
                If Not row.IsNull(table) Then newamd.Object = row(table)
                If Not row.IsNull(column) Then newamd.Column = row(column)
                ' DataTypes are harder to determine than one might think...
                Dim typeNameEnum As String = System.Enum.GetName(GetType(System.Data.OleDb.OleDbType), row("DATA_TYPE"))
                newamd.DataType = NativeTypeNameDescFromRow(typeNameEnum, row("NUMERIC_PRECISION"), row("NUMERIC_SCALE"), row("CHARACTER_MAXIMUM_LENGTH"))
                newamd.Normalise()
                columns.Add(newamd)
            Next

            Return columns
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        Finally
            If cn IsNot Nothing Then
                cn.Close()
            End If
        End Try
    End Function

End Class
