''' <summary>
''' Builds the metadata tree for an Oracle database from its data dictionary views, treating each
''' user as a schema. The root is the user list, a schema node's children are the tables it owns,
''' and a table node's children are its columns with formatted types. Catalog and column nodes yield
''' Nothing. Queries go through the data source's access factory, pass names as parameters, and log
''' any failure before rethrowing it.
''' </summary>
Public Class OracleMetaDataCachingProvider
    Inherits DataSourceMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Protected Overrides Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
        Return GetAnsiSchemas()
    End Function

    ''' <summary>
    ''' No catalog level exists here, since the root already starts at schemas.
    ''' </summary>
    Protected Overrides Function GetAnsiMetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Select Case amd.ObjectType
            Case AnsiMetaDataObject.Level.Schema
                Return GetAnsiObjects(amd)
            Case AnsiMetaDataObject.Level.Object
                Return GetAnsiColumns(amd)
            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetAnsiSchemas() As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection
            ' Sorted by name, so the root lists users alphabetically.
            Dim results As DataSet = DataSource.AccessFactory.ExecuteCommand("select username from all_users order by username")
            For Each row As DataRow In results.Tables(0).Rows
                Dim obj As New AnsiMetaDataObject
                obj.Schema = row(0)
                coll.Add(obj)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Private Function GetAnsiColumns(ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim coll As New AnsiMetaDataObjectCollection

            Dim dal As DataAccessFactory = DataSource.AccessFactory
            Dim pSchema As DataAccessFactory.ParameterPlaceholder = dal.NewParameter()
            ' Names are passed as they came from the data dictionary, which stores quoted
            ' identifiers with their exact case.
            dal.SetParam(pSchema, obj.Schema)
            Dim pObject As DataAccessFactory.ParameterPlaceholder = dal.NewParameter()
            dal.SetParam(pObject, obj.Object)
            ' COLUMN_ID order keeps the columns in their defined order. The last three columns
            ' feed the size formatting: NUMBER with precision 10 and scale 2 gives "NUMBER(10,2)",
            ' VARCHAR2 with a null precision and a declared length of 30 gives "VARCHAR2(30)", and
            ' DATE stays "DATE".
            Dim cmd As String = "select COLUMN_NAME, DATA_TYPE, DATA_PRECISION, DATA_SCALE, CHAR_COL_DECL_LENGTH from all_tab_columns where OWNER = " _
                                + pSchema.CommandToken + " and TABLE_NAME = " + pObject.CommandToken _
                                + " order by COLUMN_ID"
            Dim params() As IDbDataParameter = {pSchema.DataParameter, pObject.DataParameter}
            Dim results As DataSet = DataSource.AccessFactory.ExecuteCommand(cmd, params)

            For Each row As DataRow In results.Tables(0).Rows
                Dim obj1 As New AnsiMetaDataObject(obj)
                obj1.Column = row(0)
                obj1.DataType = NativeTypeNameDescFromRow(row(1), row(2), row(3), row(4))
                coll.Add(obj1)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    Private Function GetAnsiObjects(ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim dal As DataAccessFactory = DataSource.AccessFactory
            Dim pSchema As DataAccessFactory.ParameterPlaceholder = dal.NewParameterValue(obj.Schema)
            Dim coll As New AnsiMetaDataObjectCollection
            ' Reads all_tables only, so views owned by the schema are not listed; the single
            ' placeholder goes directly to this ExecuteCommand overload.
            Dim results As DataSet = DataSource.AccessFactory.ExecuteCommand("select table_name from all_tables where owner = " + pSchema.CommandToken + " order by table_name", pSchema)
            For Each row As DataRow In results.Tables(0).Rows
                Dim obj1 As New AnsiMetaDataObject(obj)
                obj1.Object = row(0)
                ' Owner mirrors the schema copied from the parent node.
                obj1.Owner = obj1.Schema

                coll.Add(obj1)
            Next

            Return coll
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

End Class
