''' <summary>
''' Lists user tables and their columns by querying the database's own system relations through the
''' data source's access factory, not through schema collections. The parameterless GetAnsiMetaData
''' returns each non-system relation with its owner. The overload takes one object and returns its
''' fields, each typed by SqlTypeDescription from the stored numeric field type. Both methods log
''' any exception and return Nothing rather than throwing.
''' </summary>
Public Class FirebirdMetaDataCachingProvider
    Inherits DataSourceMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Protected Overrides Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
        Try
            Dim da As DataAccessFactory = DataSource.AccessFactory
            Dim lo As New AnsiMetaDataObjectCollection
            ' The RDB$SYSTEM_FLAG=0 filter keeps only user-defined relations.
            Dim ds As DataSet = DataSource.AccessFactory.ExecuteCommand("select RDB$RELATION_NAME, RDB$OWNER_NAME from RDB$RELATIONS where RDB$SYSTEM_FLAG=0 ")
            For Each row As DataRow In ds.Tables(0).Rows
                Dim amd As New AnsiMetaDataObject
                ' Trim strips the padding from the fixed-width name fields.
                amd.Object = CType(row(0), String).Trim
                amd.Owner = CType(row(1), String).Trim
                amd.Normalise()
                lo.Add(amd)
            Next
            Return lo
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    Protected Overrides Function GetAnsiMetaData(ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim da As DataAccessFactory = DataSource.AccessFactory
            Dim pl As DataAccessFactory.ParameterPlaceholder = da.NewParameter
            ' The name is upper-cased so that a lower- or mixed-case request matches relation
            ' names stored in upper case.
            da.SetParam(pl, obj.Object.ToUpper)
            Dim lo As New AnsiMetaDataObjectCollection
            ' The placeholder's token is placed in the SQL and its value is passed separately. The
            ' LEFT JOIN keeps fields even when no matching field definition exists.
            Dim ds As DataSet = DataSource.AccessFactory.ExecuteCommand( _
            "select r.RDB$FIELD_NAME, f.RDB$FIELD_TYPE " & _
            "FROM RDB$RELATION_FIELDS r " & _
            "LEFT JOIN RDB$FIELDS f " & _
            "ON r.RDB$FIELD_SOURCE = f.RDB$FIELD_NAME " & _
            "where r.RDB$RELATION_NAME = " + pl.CommandToken _
            , pl)
            For Each row As DataRow In ds.Tables(0).Rows
                Dim amd As New AnsiMetaDataObject(obj)
                amd.Column = CType(row(0), String).Trim
                ' For example, a stored code of 37 becomes "VARCHAR".
                amd.DataType = SqlTypeDescription(CType(row(1), Integer))
                lo.Add(amd)
            Next
            Return lo
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps numeric field type codes to type names. Any code not listed becomes "UNKNOWN".
    ''' </summary>
    Function SqlTypeDescription(ByVal i As Integer) As String
        Select Case i
            Case 261
                Return "BLOB"
            Case 14
                Return "CHAR"
            Case 40
                Return "CSTRING"
            Case 11
                Return "D_FLOAT"
            Case 27
                Return "DOUBLE"
            Case 10
                Return "FLOAT"
            Case 16
                Return "INT64"
            Case 8
                Return "INTEGER"
            Case 9
                Return "QUAD"
            Case 7
                Return "SMALLINT"
            Case 12
                Return "DATE"
            Case 13
                Return "TIME"
            Case 35
                Return "TIMESTAMP"
            Case 37
                Return "VARCHAR"
            Case Else
                Return "UNKNOWN"
        End Select
    End Function

End Class
