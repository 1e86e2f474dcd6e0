' Builds a browsable metadata tree from the ADO.NET schema collections of a fresh DbConnection.
' GetRoot reads the Tables collection and keeps base tables and views. It then picks the tree's
' top level from which name parts every kept object has. GetAnsiColumns reads the Columns
' collection for one object, using the restriction count from the cached metadata collections
' table. Providers name their schema columns differently, so each field is looked up under several
' alternative names, and the first one found wins. Option Strict Off lets raw row values be
' assigned straight to string properties.
Option Strict Off

Imports System.Data.Common

Public Class ADOMetaDataCachingProvider
    Inherits DataSourceMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Protected Overrides Function GetAnsiMetaData() As AnsiMetaDataObjectCollection
        Return GetRoot()
    End Function

    ''' <summary>
    ''' Only object-level nodes have children here, namely their columns. Every other level gets
    ''' Nothing.
    ''' </summary>
    Protected Overrides Function GetAnsiMetaData(ByVal amd As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Select Case amd.ObjectType
            Case AnsiMetaDataObject.Level.Object
                Return GetAnsiColumns(amd)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' A failure is logged and Nothing is returned. The GetSchema overloads then fail on Open
    ''' inside their own Try blocks and return Nothing too.
    ''' </summary>
    Private Function NewConnection() As DbConnection
        Try
            Return DataSource.AccessFactory.Connection
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' With no collection name, GetSchema returns the MetaDataCollections table, which lists each
    ''' collection's name and its number of restrictions. Unlike the other overloads, this one does
    ''' not log failures.
    ''' </summary>
    Private Function GetSchema() As System.Data.DataTable
        Dim conn As DbConnection = Nothing
        Try
            conn = NewConnection()
            conn.Open()
            Dim result As DataTable = conn.GetSchema()
            ' Close runs on success and again in Finally. The inner Try in Finally swallows any
            ' error from the second Close, including a null connection when NewConnection failed.
            conn.Close()
            Return result
        Catch ex As Exception
            Return Nothing
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Function

    Private Function GetSchema(ByVal collection As String) As System.Data.DataTable
        Dim conn As DbConnection = Nothing
        Try
            conn = NewConnection()
            conn.Open()
            Dim result As DataTable = conn.GetSchema(collection)
            conn.Close()
            Return result
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Function

    Private Function GetSchema(ByVal collection As String, ByVal restrictionValues As String()) As System.Data.DataTable
        Dim conn As DbConnection = Nothing
        Try
            conn = NewConnection()
            conn.Open()
            ' A Nothing entry in restrictionValues leaves that part of the filter open.
            Dim result As DataTable = conn.GetSchema(collection, restrictionValues)
            conn.Close()
            Return result
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Fetched on first use and kept for the instance's lifetime. If the fetch fails it stays
    ''' Nothing and is tried again on the next access.
    ''' </summary>
    Private _restrictions As DataTable
    Private ReadOnly Property Restrictions() As DataTable
        Get
            If _restrictions Is Nothing Then
                _restrictions = GetSchema(DbMetaDataCollectionNames.Restrictions.ToString)
            End If
            Return _restrictions
        End Get
    End Property

    ''' <summary>
    ''' Source for ColumnsRestictionCount. A failed fetch is retried on the next access, as with
    ''' Restrictions.
    ''' </summary>
    Private _metaDataCollection As DataTable
    Private ReadOnly Property MetaDataCollection() As DataTable
        Get
            If _metaDataCollection Is Nothing Then
                _metaDataCollection = GetSchema()
            End If
            Return _metaDataCollection
        End Get
    End Property

    ''' <summary>
    ''' Member names are passed through ToString as the collection names "Tables" and "Columns".
    ''' </summary>
    Private Enum SchemaCollectionNames
        Tables
        Columns
    End Enum

    Private Function TablesRestictionCount() As Integer
        For Each row As DataRow In Restrictions.Rows
            If CStr(row(0)) = SchemaCollectionNames.Tables.ToString Then
                Return CType(row(2), Integer)
            End If
        Next
    End Function

    ''' <summary>
    ''' Reads the second column, NumberOfRestrictions, of the Columns row in MetaDataCollections.
    ''' The Static local caches the answer for each instance. If the collection is not listed, the
    ''' answer is 0. If the table could not be read, Rows throws, the caller catches it, and result
    ''' stays -1, so the lookup runs again next time.
    ''' </summary>
    Private Function ColumnsRestictionCount() As Integer
        Static result As Integer = -1
        If result >= 0 Then Return result
        For Each row As DataRow In MetaDataCollection.Rows
            If CStr(row(0)) = SchemaCollectionNames.Columns.ToString Then
                result = CType(row(1), Integer)
                Return result
            End If
        Next
        result = 0
        Return result
    End Function

    Private Function GetRoot() As AnsiMetaDataObjectCollection
        Dim hasCat As Boolean = True
        Dim hasSchema As Boolean = True
        Try
            Dim lo As New List(Of AnsiMetaDataObject)
            ' Matching is exact and case-sensitive, so any other TABLE_TYPE value, such as a
            ' system table type, is left out.
            Static tableTypes As String() = New String() {"TABLE", "BASE TABLE", "VIEW"}
            Dim cat As DataColumn
            Dim sh As DataColumn
            Dim tn As DataColumn
            Dim tny As DataColumn
            'cat = "TABLE_CATALOG"	string
            'schema = "TABLE_SCHEMA"	string
            'name = "TABLE_NAME"	string
            'ty = "TABLE_TYPE"	string
            Dim t As DataTable = GetSchema(SchemaCollectionNames.Tables.ToString)
            ' Turned into an exception so that the outer Catch logs it and rethrows to the caller.
            If t Is Nothing Then Throw New ArgumentException("Unable to read meta data")
            cat = t.Columns("TABLE_CATALOG")
            If cat Is Nothing Then cat = t.Columns("TABLE_CAT")
            If cat Is Nothing Then cat = t.Columns("TABLE_QUALIFIER")
            sh = t.Columns("TABLE_SCHEMA")
            If sh Is Nothing Then sh = t.Columns("TABLE_SCHEM")
            If sh Is Nothing Then sh = t.Columns("TABLE_OWNER")
            tn = t.Columns("TABLE_NAME")
            tny = t.Columns("TABLE_TYPE")
            For Each r As DataRow In t.Rows
                ' Rows with a null type are skipped along with those of other types.
                If Not r.IsNull(tny) AndAlso Array.IndexOf(tableTypes, CStr(r(tny))) >= 0 Then
                    Dim tmd As New AnsiMetaDataObject
                    If (cat IsNot Nothing) AndAlso Not r.IsNull(cat) Then
                        tmd.Catalog = r(cat)
                    End If
                    If (sh IsNot Nothing) AndAlso Not r.IsNull(sh) Then
                        tmd.Schema = r(sh)
                    End If
                    If (tn IsNot Nothing) AndAlso Not r.IsNull(tn) Then
                        tmd.Object = r(tn)
                    End If
                    tmd.Normalise()
                    lo.Add(tmd)
                    ' With Option Strict Off, Nothing compares equal to "", so an unset catalog
                    ' counts as missing. For example, if one table has catalog "db1" and another
                    ' has none, hasCat becomes False and the schema parts are tested next. An
                    ' empty list leaves both flags True and goes to CatalogTopLevel.
                    hasCat = hasCat AndAlso tmd.Catalog <> ""
                    hasSchema = hasSchema AndAlso tmd.Schema <> ""
                End If
            Next
            ' The tree starts at the highest level that every object has a value for: catalog,
            ' then schema, then the objects themselves.
            If hasCat Then
                Return CatalogTopLevel(lo)
            ElseIf hasSchema Then
                Return SchemaTopLevel(lo)
            Else
                Return ObjectTopLevel(lo)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Takes an object-level node and returns one child per row of the Columns collection, each
    ''' carrying its type description. Errors are logged and rethrown.
    ''' </summary>
    Public Function GetAnsiColumns(ByVal obj As AnsiMetaDataObject) As AnsiMetaDataObjectCollection
        Try
            Dim tn As DataColumn
            ' cat = "TABLE_CATALOG"	string
            ' schema = "TABLE_SCHEMA"	string
            ' tbl = "TABLE_NAME"	string
            ' col = "COLUMN_NAME"	string
            ' dty = "DATA_TYPE"	string
            Dim restrictionValues As String() = Nothing
            Try
                ' The array length must equal the provider's restriction count. For a count of 3,
                ' the array is {schema, object, Nothing}, and the final Nothing leaves the column
                ' name unrestricted.
                Select Case ColumnsRestictionCount()
                    Case 4
                        restrictionValues = New String() {obj.Catalog, obj.Schema, obj.Object, Nothing}
                    Case 3
                        restrictionValues = New String() {obj.Schema, obj.Object, Nothing}
                    Case 2
                        restrictionValues = New String() {obj.Object, Nothing}
                End Select
            Catch ex As Exception
            Finally
                ' Runs after any case, and after a swallowed exception. It supplies a three-part
                ' catalog, schema and object filter whenever the count was not 2, 3 or 4.
                If restrictionValues Is Nothing Then restrictionValues = New String() {obj.Catalog, obj.Schema, obj.Object}
            End Try
            Dim t As DataTable = GetSchema(SchemaCollectionNames.Columns.ToString, restrictionValues)
            If t Is Nothing Then Throw New ArgumentException("Unable to read meta data")
            Dim cat As DataColumn = t.Columns("TABLE_CATALOG")
            If cat Is Nothing Then cat = t.Columns("TABLE_CAT")
            If cat Is Nothing Then cat = t.Columns("TABLE_QUALIFIER")
            Dim sh As DataColumn = t.Columns("TABLE_SCHEMA")
            If sh Is Nothing Then sh = t.Columns("TABLE_SCHEM")
            If sh Is Nothing Then sh = t.Columns("TABLE_OWNER")
            tn = t.Columns("TABLE_NAME")
            Dim cnm As DataColumn = t.Columns("COLUMN_NAME")
            ' The first column name that exists is used. Later entries are only reached when every
            ' earlier one is absent.
            Dim tyc As DataColumn = t.Columns("TYPE_NAME")
            If tyc Is Nothing Then tyc = t.Columns("DATA_TYPE_NAME")
            If tyc Is Nothing Then tyc = t.Columns("PROVIDER_DATA_TYPE_NAME") 'Teradata
            If tyc Is Nothing Then tyc = t.Columns("COLUMN_DATA_TYPE")
            If tyc Is Nothing Then tyc = t.Columns("TYPE_NAME")
            If tyc Is Nothing Then tyc = t.Columns("DATA_TYPE") 'teradata 
            If tyc Is Nothing Then tyc = t.Columns("COLUMN_TYPE") 'teradata 
            Dim len As DataColumn = t.Columns("LENGTH")
            If len Is Nothing Then len = t.Columns("BUFFER_LENGTH")
            If len Is Nothing Then len = t.Columns("COLUMN_SIZE")
            If len Is Nothing Then len = t.Columns("CHARACTER_MAXIMUM_LENGTH")
            If len Is Nothing Then len = t.Columns("LENGTH")
            Dim scl As DataColumn = t.Columns("SCALE")
            If scl Is Nothing Then scl = t.Columns("DECIMAL_DIGITS")
            If scl Is Nothing Then scl = t.Columns("NUMERIC_SCALE")
            Dim prc As DataColumn = t.Columns("NUMERIC_PRECISION")
            If prc Is Nothing Then prc = t.Columns("NUMERIC_PREC")
            If prc Is Nothing Then prc = t.Columns("PRECISION")
            ' COLUMN_SIZE is the last fallback for both precision and length, so the same value
            ' can feed both.
            If prc Is Nothing Then prc = t.Columns("COLUMN_SIZE")
            Dim amdo As New AnsiMetaDataObjectCollection
            For Each r As DataRow In t.Rows
                ' Built from the requested object, then given the table and column names from the
                ' row.
                Dim tmd As New AnsiMetaDataObject(obj)
                If Not r.IsNull(tn) Then tmd.Object = r(tn)
                If Not r.IsNull(cnm) Then tmd.Column = r(cnm)
                ' Option Strict Off permits the implicit conversion of the row value to String.
                Dim nm As String = r(tyc)
                ' The raw precision, scale and length values are passed through unconverted and
                ' may be DBNull.
                tmd.DataType = NativeTypeNameDescFromRow(nm, r(prc), r(scl), r(len))
                tmd.Normalise()
                amdo.Add(tmd)
            Next
            Return amdo
        Catch ex As Exception
            TraceLog.Log(ex)
            Throw ex
        End Try
    End Function

End Class
