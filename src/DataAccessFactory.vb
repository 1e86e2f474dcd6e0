' Provides database access that does not depend on any one provider, on top of seven abstract
' members that each subclass implements with its own provider's connection, command, adapter and
' parameter types and its placeholder syntax. Queries flow through ExecuteCommand, which either
' opens and closes its own connection or borrows a caller's transaction. It fills a DataSet
' through the provider adapter and then splits array-valued columns into one scalar column per
' element. Parameters are built as ParameterPlaceholder pairs (the token written into the SQL plus
' the provider parameter object), named from a shared counter and typed by the SetParam overloads.
' A failure to open a connection is reported to the owning DataSource before the exception is
' rethrown.
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.Common

Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Data.Odbc

Public MustInherit Class DataAccessFactory
    ''' <summary>
    ''' The failure paths in OpenConnection and VerifyConnection call into this DataSource, so it
    ''' must be set before a connection can fail.
    ''' </summary>
    Private _ds As DataSource
    Private _connectionString As String

    ''' <summary>
    ''' Ties the text inserted into a SQL statement to the provider parameter that is bound to the
    ''' command for that spot.
    ''' </summary>
    Public Class ParameterPlaceholder
        Private _commandToken As String
        Public DataParameter As IDbDataParameter

        Public Property CommandToken() As String
            Get
                Return _commandToken
            End Get
            Set(ByVal Value As String)
                _commandToken = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the token, so appending a placeholder to a StringBuilder or passing it to
        ''' String.Format writes the placeholder text into the SQL.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.CommandToken
        End Function

    End Class


    Public Class ParameterPlaceholderCollection
        Inherits CollectionBase
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Appends all of p1 and then all of p2 straight into InnerList, which skips the Nothing
        ''' filter in Add. A Nothing argument makes ArrayList.AddRange throw ArgumentNullException.
        ''' </summary>
        Public Sub New(ByVal p1 As ParameterPlaceholderCollection, ByVal p2 As ParameterPlaceholderCollection)
            MyBase.New()
            Me.InnerList.AddRange(p1)
            Me.InnerList.AddRange(p2)
        End Sub

        Public Sub Add(ByVal value As ParameterPlaceholder)
            ' A Nothing placeholder is ignored, so Count matches the parameters that actually
            ' exist.
            If (Not value Is Nothing) Then
                List.Add(value)
            End If
        End Sub

        Default Public Property Item(ByVal index As Integer) As ParameterPlaceholder
            Get
                Return CType(List.Item(index), ParameterPlaceholder)
            End Get
            Set(ByVal Value As ParameterPlaceholder)
                List.Item(index) = Value
            End Set
        End Property

        Public Sub Remove(ByVal value As ParameterPlaceholder)
            List.Remove(value)
        End Sub
    End Class

    ''' <summary>
    ''' The paramList order must match the order of the tokens in the fragment, because providers
    ''' that use "?" bind parameters by position rather than by name.
    ''' </summary>
    Public Class SqlFragment
        Public fragment As String
        Public paramList As ParameterPlaceholderCollection
        Public Sub New()
            paramList = New ParameterPlaceholderCollection
        End Sub
    End Class

#Region " Abstract methods and properties "
    ''' <summary>
    ''' Returns an empty provider command. The base Command overloads below do not use it; they call
    ''' CreateCommand on a connection instead.
    ''' </summary>
    Public MustOverride Function Command() As IDbCommand
    ''' <summary>
    ''' Must return a new, unopened provider connection. Connection(connectionString) then
    ''' overwrites its ConnectionString.
    ''' </summary>
    Public MustOverride Function Connection() As IDbConnection
    ''' <summary>
    ''' Supplies the adapter that ExecuteCommand fills from.
    ''' </summary>
    Public MustOverride Function DataAdapter() As IDbDataAdapter
    ''' <summary>
    ''' NewParameter asks this for a fresh provider parameter on every call.
    ''' </summary>
    Public MustOverride Function DataParameter() As IDbDataParameter
    ''' <summary>
    ''' Gives the text written into the SQL for a parameter name: "?" for the positional providers
    ''' here, or "@" plus the name.
    ''' </summary>
    Public MustOverride Function BindParameterCommandPlacemarker(ByVal name As String) As String
    ''' <summary>
    ''' Gives the name set on the parameter object itself. It can differ from the SQL token.
    ''' </summary>
    Public MustOverride Function BindParameterParameterName(ByVal name As String) As String
    ''' <summary>
    ''' Removes this provider's placeholder text from a statement.
    ''' </summary>
    Public MustOverride Function StripParameterPlacemarkers(ByVal stmt As String) As String
#End Region


    ''' <summary>
    ''' Cached once, so SetParam does not call GetType on every Enum.Parse.
    ''' </summary>
    Private Shared _dbTypeType As Type = GetType(DbType)

#Region " Createors of basic data access objects, available to inherited classes "
    ''' <summary>
    ''' The command is not attached to any transaction.
    ''' </summary>
    Public Function Command( _
            ByVal con As IDbConnection, _
            ByVal cmdText As String) _
            As IDbCommand
        Dim cmd As IDbCommand

        cmd = con.CreateCommand
        cmd.CommandText = cmdText

        Return cmd
    End Function

    Public Function Command( _
            ByVal txn As IDbTransaction, _
            ByVal cmdText As String, _
            ByVal params As IEnumerable) _
            As IDbCommand
        Dim cmd As IDbCommand

        ' Transaction is assigned after creation, because ADO.NET providers such as SqlClient
        ' refuse to run a command whose Transaction does not match the connection's open
        ' transaction.
        cmd = Command(txn.Connection, cmdText, params)
        cmd.Transaction = txn

        Return cmd
    End Function

    Public Function Command( _
            ByVal con As IDbConnection, _
            ByVal cmdText As String, _
            ByVal params As IEnumerable) _
            As IDbCommand
        Dim cmd As IDbCommand
        Dim param As IDataParameter

        cmd = Command(con, cmdText)

        ' Every element must be an IDataParameter, or the loop throws InvalidCastException. A
        ' Nothing params argument throws NullReferenceException.
        For Each param In params
            cmd.Parameters.Add(param)
        Next

        Return cmd
    End Function

    Public Function Connection(ByVal connectionString As String) As IDbConnection
        Dim con As IDbConnection

        ' Builds the connection through the provider override and then replaces its connection
        ' string; the connection is returned unopened.
        con = Me.Connection
        con.ConnectionString = connectionString

        Return con
    End Function
#End Region

    Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
        MyBase.New()
        _connectionString = connectionString
        _ds = ds
    End Sub

    Public Property DataSource() As DataSource
        Get
            Return _ds
        End Get
        Set(ByVal Value As DataSource)
            _ds = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal Value As String)
            _connectionString = Value
        End Set
    End Property
	
    Public Event ConnectionSuccessful(ByVal sender As Object)

    Public Sub VerifyConnection()
        Try
            ' Opens a throwaway connection only to prove that the details work, and closes it at
            ' once.
            OpenConnection.Close()
        Catch e As Exception
            TraceLog.Log(e)

            ' The user may want to change the connection details here.
            Me._ds.AccessFactoryConnectionFailed(Me)

            Throw e
        End Try
    End Sub

    ''' <summary>
    ''' The failure is still logged and reported by VerifyConnection. Only the exception is turned
    ''' into False.
    ''' </summary>
    Public Function TryVerifyConnection() As Boolean
        Try
            VerifyConnection()
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

#Region " Object pool management "
    ''' <summary>
    ''' Every call creates and opens a new connection, and the caller owns it and must close it.
    ''' </summary>
    Public Function OpenConnection() As IDbConnection
        Dim cnn As IDbConnection

        Try
            cnn = Connection(Me.ConnectionString)
            cnn.Open()
            Return cnn
        Catch e As Exception
            ' The DataSource is told about the failure before the exception goes back to the
            ' caller.
            Me._ds.AccessFactoryConnectionFailed(Me)
            Throw e
        End Try
    End Function

    Public Function BeginNewTransaction() As IDbTransaction
        Dim cnn As IDbConnection

        ' The new connection can be reached only through the returned transaction's Connection, so
        ' callers release it with CommitAndClose or RollbackAndClose.
        cnn = OpenConnection()
        Return cnn.BeginTransaction()
    End Function

#End Region

#Region "Executors of database work"
    ' Hmm, the speed advantage of passing everything as a single efficient block
    ' is probably moot due to the fact that the db-server is probably on a different machine.
    ' Underneath the DBMS has to execute just as many statements.

    Public Sub ExecuteNonQueryCommand(ByVal commandText As String)
        ' Goes through the DataSet path, so even a statement that returns no rows is run by an
        ' adapter Fill on a connection the call opens and closes itself.
        ExecuteCommand(commandText, CType(Nothing, IDataParameter()))
    End Sub

    Public Sub ExecuteAutonomousCommand(ByVal commandText As String)
        ' Follows the same path as ExecuteNonQueryCommand. It runs on its own freshly opened
        ' connection, outside any transaction the caller holds.
        ExecuteCommand(commandText, CType(Nothing, IDataParameter()))
    End Sub

    Public Sub ExecuteNonQueryCommand(ByVal txn As IDbTransaction, ByVal commandText As String, ByVal params As IDbDataParameter())
        Dim cmd As IDbCommand
        Dim param As IDbDataParameter

        ' Borrows the transaction's connection and leaves it open; committing and closing stay
        ' with the caller. params may be Nothing.
        cmd = txn.Connection.CreateCommand
        cmd.CommandText = commandText
        cmd.Transaction = txn
        If Not params Is Nothing Then
            For Each param In params
                cmd.Parameters.Add(param)
            Next
        End If

        cmd.ExecuteNonQuery()
    End Sub

    Public Function ExecuteCommand(ByVal commandText As String) As DataSet
        Return ExecuteCommand(commandText, CType(Nothing, IDataParameter()))
    End Function

    Public Function ExecuteCommand(ByVal commandText As String, ByVal p1 As ParameterPlaceholder) As DataSet
        ' The ExecuteCommand overloads that take placeholders pass their DataParameters in
        ' argument order, which must match the token order for positional providers.
        Return ExecuteCommand(commandText, New IDataParameter() {p1.DataParameter})
    End Function

    Public Function ExecuteCommand(ByVal commandText As String, ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder) As DataSet
        Return ExecuteCommand(commandText, New IDataParameter() {p1.DataParameter, p2.DataParameter})
    End Function

    Public Function ExecuteCommand(ByVal commandText As String, ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder, ByVal p3 As ParameterPlaceholder) As DataSet
        Return ExecuteCommand(commandText, New IDataParameter() {p1.DataParameter, p2.DataParameter, _
                                                                      p3.DataParameter})
    End Function

    Public Function ExecuteCommand(ByVal commandText As String, ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder, ByVal p3 As ParameterPlaceholder, ByVal p4 As ParameterPlaceholder) As DataSet
        Return ExecuteCommand(commandText, New IDataParameter() {p1.DataParameter, p2.DataParameter, _
                                                                      p3.DataParameter, p4.DataParameter})
    End Function

    Public Function ExecuteCommand(ByVal commandText As String, ByVal params As IDataParameter()) As DataSet
        Dim cmd As IDbCommand
        Dim cnn As IDbConnection

        ' The connection is opened before the Try, so a failed open has nothing to close. Once it
        ' is open, Finally closes it even when the query throws. The returned DataSet is
        ' disconnected and stays usable afterwards.
        cnn = OpenConnection()
        Try
            cmd = cnn.CreateCommand()
            cmd.CommandText = commandText
            Return ExecuteCommand(cmd, params)
        Finally
            cnn.Close()
        End Try
    End Function

    Public Function ExecuteReader(ByVal commandText As String, ByVal params As IDataParameter()) As IDataReader
        Dim cmd As IDbCommand
        Dim cnn As IDbConnection
        Dim param As IDataParameter

        cnn = OpenConnection()
        cmd = cnn.CreateCommand()
        cmd.CommandText = commandText

        If Not params Is Nothing Then
            For Each param In params
                cmd.Parameters.Add(param)
            Next
        End If

        ' CloseConnection ties the connection's lifetime to the reader: the caller must close the
        ' reader, or the connection stays open.
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Function ExecuteCommand(ByVal txn As IDbTransaction, ByVal commandText As String, ByVal p1 As ParameterPlaceholder) As DataSet
        ' The transaction overloads never close the connection; it belongs to the transaction.
        Return ExecuteCommand(txn, commandText, New IDataParameter() {p1.DataParameter})
    End Function
    Public Function ExecuteCommand(ByVal txn As IDbTransaction, ByVal commandText As String, ByVal params As IDataParameter()) As DataSet
        Dim cmd As IDbCommand
        Dim cnn As IDbConnection

        cnn = txn.Connection
        cmd = cnn.CreateCommand()
        cmd.Transaction = txn
        cmd.CommandText = commandText
        Return ExecuteCommand(cmd, params)
    End Function

    ''' <summary>
    ''' This is the shared worker for every DataSet query. It adds the parameters, fills through the
    ''' provider adapter, logs the SQL text at Trace level and splits array columns. Any exception
    ''' is logged and rethrown.
    ''' </summary>
    Private Function ExecuteCommand(ByVal cmd As IDbCommand, ByVal params As IDataParameter()) As DataSet
        Dim param As IDataParameter
        Dim da As IDbDataAdapter
        Dim ds As DataSet

        Try

            If Not params Is Nothing Then
                For Each param In params
                    cmd.Parameters.Add(param)
                Next
            End If

            da = Me.DataAdapter()
            da.SelectCommand = cmd

            ds = New DataSet

            TraceLog.Log(TraceLog.TraceDetailLevel.Trace, cmd.CommandText)

            ' The Fill must come before ExpandArrayColumns, because the split works on the loaded
            ' rows.
            da.Fill(ds)

            'expand all array columns into separate sql columns
            ExpandArrayColumns(ds)

            Return ds

        Catch e As Exception
            TraceLog.Log(e)
            Throw e
        End Try
    End Function

#End Region

#Region "array expanding"

    ''' <summary>
    ''' Each table is split independently.
    ''' </summary>
    Public Sub ExpandArrayColumns(ByVal ds As DataSet)
        Dim dt As DataTable
        For Each dt In ds.Tables
            ExpandArrayColumns(dt)
        Next
    End Sub

    Public Sub ExpandArrayColumns(ByVal dt As DataTable)
        Dim i As Integer
        Dim sourceDc As DataColumn
        Dim newDc() As DataColumn

        i = 0
        ' A While loop with a manual index is used because columns are removed and appended while
        ' the loop runs. The index moves only past columns that stay in place. After a removal,
        ' the column that shifts into slot i is examined next, and element columns appended at the
        ' end are reached later, so nested array element types are split again.
        While (i < dt.Columns.Count)
            sourceDc = dt.Columns(i)

            ' column is blob or array type
            If sourceDc.DataType Is GetType(Byte()) Then
                'it's ok, blobs are ok
                i += 1
            ElseIf sourceDc.DataType.IsArray OrElse sourceDc.DataType Is GetType(System.Array) Then
                ' column is array
                TraceLog.LogTrace("The column " + sourceDc.ColumnName + " is an array type, splitting")
                ' For example, a column "vals" whose first non-null value is an Integer array {1,
                ' 2, 3} becomes Int32 columns vals_0, vals_1 and vals_2. These are appended at the
                ' end, and the source column is then removed.
                newDc = buildArrayColumns(sourceDc)
                If newDc Is Nothing Then
                    ' there was no data in any of the row columns, therefore we do not have type information
                    ' just default to type string and carry on
                    TraceLog.LogTrace("The column " + sourceDc.ColumnName + " is an array type but all were null, creating a string column through lack of type information")
                    ' The old column is removed before the String column is added, so its name is
                    ' free to reuse. Every value was null, so no data is lost.
                    dt.Columns.Remove(sourceDc)
                    dt.Columns.Add(sourceDc.ColumnName, GetType(String))
                Else
                    dt.Columns.Remove(sourceDc)
                    ' do not increment our counter since a) the column has gone, b) new column's may need to be split if oracle (doh!)
                End If
            Else
                ' column is some other type, move on
                i += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Scans the rows in table order and returns Nothing when the table has no rows or every value
    ''' is null.
    ''' </summary>
    Private Function findFirstNotNullRow(ByVal dc As DataColumn) As DataRow
        Dim r As Integer
        Dim dr As DataRow
        Dim dt As DataTable

        dt = dc.Table

        For r = 0 To dt.Rows.Count - 1
            dr = dt.Rows(r)
            If Not dr.IsNull(dc) Then
                'this is the only place the dr is of use
                Return dr
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' The first non-null row fixes the shape. Its array bounds decide how many columns there are,
    ''' and its element type decides their type. Every later row is fitted into that shape.
    ''' </summary>
    Private Function buildArrayColumns(ByVal sourceDc As DataColumn) As DataColumn()
        ' BEWARE this adds the columns to the datatable not just creates them
        Dim l As Integer
        Dim u As Integer
        Dim i As Integer
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim newDcList() As DataColumn
        Dim t As Type
        Dim a As Array
        Dim o As Object
        Dim targetDc As DataColumn
        Dim targetName As String
        Dim dt As DataTable
        Dim row As Integer

        dt = sourceDc.Table

        dr = findFirstNotNullRow(sourceDc)

        If dr Is Nothing Then
            Return Nothing
        End If

        'found the first not null row, build a set of columns equal to the array size of the first row
        a = CType(dr(sourceDc), Array)
        l = a.GetLowerBound(0)
        u = a.GetUpperBound(0)
        t = a.GetType.GetElementType
        ' The slots are indexed by element index. For the usual zero-based array, there is one
        ' slot per element.
        ReDim newDcList(u)

        For i = l To u
            ' The candidate name is source name, underscore and index ("vals_0"), and it is passed
            ' with the table to DatasetHelper.SuffixDuplicateColumnName, whose result becomes the
            ' column name.
            targetName = DatasetHelper.SuffixDuplicateColumnName(dt, sourceDc.ColumnName + "_" + i.ToString)
            TraceLog.LogTrace("The column " + sourceDc.ColumnName + " element " + i.ToString + " is being copied to " + targetName)
            dc = New DataColumn(targetName, t)
            newDcList(i) = dc
            dt.Columns.Add(dc)
        Next

        ' now loop through all rows, copying array values into the element-specific columns
        For row = 0 To dt.Rows.Count - 1
            dr = dt.Rows(row)
            If dr.IsNull(sourceDc) Then
                'the data in a datarow array is never actually null, if null an array has not been instanced at all
                'in which case there would be no number of elements to distribute between colmns and no type is known
            Else
                a = CType(dr(sourceDc), Array)
                ' Math.Min bounds the copy by both arrays. If the first row had three elements
                ' (u=2), a row of five fills only vals_0 to vals_2, and a row of one fills only
                ' vals_0.
                For i = l To Math.Min(u, a.GetUpperBound(0))
                    targetDc = newDcList(i)

                    o = a.GetValue(i)
                    ' Skipped slots leave the cell at its default DBNull.
                    If Not o Is Nothing Then 'could have empty slots in the array, particularly if fixed size
                        dr(targetDc) = o
                    End If
                Next
            End If
        Next

        ' The columns returned are already part of the table.
        Return newDcList
    End Function

#End Region


#Region " Acting on transactions and their connections "
    Public Shared Sub CommitAndClose(ByVal txn As IDbTransaction)
        Dim cnn As IDbConnection

        ' The connection is read before Commit because some providers, such as SqlClient, clear
        ' Transaction.Connection once the transaction completes.
        cnn = txn.Connection
        txn.Commit()
        cnn.Close()
    End Sub

    Public Shared Sub RollbackAndClose(ByVal txn As IDbTransaction)
        Dim cnn As IDbConnection
        ' A Nothing transaction is a no-op, so a transaction that was never started can be passed
        ' in.
        If txn Is Nothing Then
            Exit Sub
        End If

        cnn = txn.Connection
        ' Finally closes the connection even when Rollback throws, and the rollback exception
        ' still propagates.
        Try
            txn.Rollback()
        Finally
            cnn.Close()
        End Try
    End Sub

    Public Shared Sub TryRollbackAndClose(ByVal txn As IDbTransaction)
        ' Every exception from the rollback or the close is discarded, so the caller sees no error
        ' even when the rollback failed.
        Try
            RollbackAndClose(txn)
        Catch e As Exception
        End Try
    End Sub

#End Region

#Region " Methods to support dynamic sql generation "
    ''' <summary>
    ''' The counter is shared by all factory instances, so names continue the sequence p1, p2, p3
    ''' across factories rather than restarting for each one.
    ''' </summary>
    Private Shared _defaultParamNumber As Integer
    Public Shared Function defaultParamName() As String
        _defaultParamNumber += 1
        Return "p" & _defaultParamNumber
    End Function

    Public Function NewParameter() As ParameterPlaceholder
        ' The new parameter has a fresh name and no value set.
        Return NewParameter(defaultParamName)
    End Function

    Public Function NewParameterValue(ByVal s As String) As ParameterPlaceholder
        Dim pp As ParameterPlaceholder

        pp = NewParameter(defaultParamName)
        ' Resolves to the String overload of SetParam, so an empty or Nothing string is bound as
        ' DBNull.
        Me.SetParam(pp, s)
        Return pp
    End Function

    Public Function NewParameterValue(ByVal o As Object) As ParameterPlaceholder
        Dim pp As ParameterPlaceholder

        pp = NewParameter(defaultParamName)
        ' The argument's static type is Object, so the Object overload of SetParam runs. Through
        ' that overload an empty string is kept as a zero-length String rather than turned into
        ' NULL.
        Me.SetParam(pp, o)
        Return pp
    End Function

    Public Function NewParameterValue(ByVal o As Object, ByVal blobSize As Integer) As ParameterPlaceholder
        Dim pp As ParameterPlaceholder

        pp = NewParameter(defaultParamName)
        ' Sets DbType.Binary directly instead of calling SetParam(param, o, size), so the blob
        ' overrides in provider subclasses do not apply to this method.
        If o Is Nothing Then
            Me.SetParamNULL(pp)
        Else
            With pp.DataParameter
                .DbType = DbType.Binary
                .Value = o
                .Size = blobSize
            End With
        End If
        Return pp
    End Function

    Public Function NewParameter(ByVal name As String) As ParameterPlaceholder
        Dim pp As ParameterPlaceholder

        pp = New ParameterPlaceholder
        pp.CommandToken = BindParameterCommandPlacemarker(name)
        pp.DataParameter = DataParameter()
        pp.DataParameter.ParameterName = BindParameterParameterName(name)
        pp.DataParameter.Direction = ParameterDirection.Input
        Return pp
    End Function

    ' Create an array of all data parameters from two collectionse
    Public Function ParamList(ByVal p1 As ParameterPlaceholderCollection, ByVal p2 As ParameterPlaceholderCollection) As IDbDataParameter()
        ' The array is sized exactly, with p1's parameters first and then p2's. When both
        ' collections are empty, Dim result(-1) gives a zero-length array.
        Dim result(p1.Count + p2.Count - 1) As IDbDataParameter
        Dim index As Integer
        Dim pp As ParameterPlaceholder

        For Each pp In p1
            result(index) = pp.DataParameter
            index += 1
        Next

        For Each pp In p2
            result(index) = pp.DataParameter
            index += 1
        Next

        Return result
    End Function


    ' Create an array of all data parameters from a collection
    Public Function ParamList(ByVal parameterPlaceholders As ParameterPlaceholder()) As IDbDataParameter()
        ' GetUpperBound(0) of an empty array is -1, so an empty input gives an empty result.
        Dim result(parameterPlaceholders.GetUpperBound(0)) As IDbDataParameter
        Dim index As Integer
        Dim pp As ParameterPlaceholder

        For Each pp In parameterPlaceholders
            result(index) = pp.DataParameter
            index += 1
        Next

        Return result
    End Function

    ' Create an array of all data parameters from a collection
    Public Function ParamList(ByVal parameterPlaceholders As ParameterPlaceholderCollection) As IDbDataParameter()
        ' Array order follows collection order.
        Dim result(parameterPlaceholders.Count - 1) As IDbDataParameter
        Dim i As Integer

        For i = 0 To parameterPlaceholders.Count - 1
            result(i) = parameterPlaceholders.Item(i).DataParameter
        Next

        Return result
    End Function


    Public Function ParamList(ByVal p1 As ParameterPlaceholder) As IDbDataParameter()
        ' The fixed-count ParamList overloads keep argument order, which matters for positional
        ' "?" providers.
        Dim result(0) As IDbDataParameter

        result(0) = p1.DataParameter

        Return result
    End Function

    Public Function ParamList(ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder) As IDbDataParameter()
        Dim result(1) As IDbDataParameter

        result(0) = p1.DataParameter
        result(1) = p2.DataParameter

        Return result
    End Function

    Public Function ParamList(ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder, ByVal p3 As ParameterPlaceholder) As IDbDataParameter()
        Dim result(2) As IDbDataParameter

        result(0) = p1.DataParameter
        result(1) = p2.DataParameter
        result(2) = p3.DataParameter

        Return result
    End Function

    Public Function ParamList(ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder, ByVal p3 As ParameterPlaceholder, ByVal p4 As ParameterPlaceholder) As IDbDataParameter()
        Dim result(3) As IDbDataParameter

        result(0) = p1.DataParameter
        result(1) = p2.DataParameter
        result(2) = p3.DataParameter
        result(3) = p4.DataParameter

        Return result
    End Function

    Public Function ParamList(ByVal p1 As ParameterPlaceholder, ByVal p2 As ParameterPlaceholder, ByVal p3 As ParameterPlaceholder, ByVal p4 As ParameterPlaceholder, ByVal p5 As ParameterPlaceholder) As IDbDataParameter()
        Dim result(4) As IDbDataParameter

        result(0) = p1.DataParameter
        result(1) = p2.DataParameter
        result(2) = p3.DataParameter
        result(3) = p4.DataParameter
        result(4) = p5.DataParameter

        Return result
    End Function

    Public Overridable Sub SetParam(ByVal param As ParameterPlaceholder, ByVal o As Object, ByVal size As Integer)
        ' Provider subclasses override only the IDbDataParameter form below. This form reaches the
        ' override through the overridable call.
        SetParam(param.DataParameter, o, size)
    End Sub

    Public Overridable Sub SetParam(ByVal param As IDbDataParameter, ByVal o As Object, ByVal size As Integer)
        ' Nothing becomes DBNull. Any other object is sent as generic Binary with the caller's
        ' size.
        If o Is Nothing Then
            SetParamNULL(param)
            Return
        End If
        param.DbType = DbType.Binary
        param.Value = o
        param.Size = size
    End Sub

    Public Overridable Sub SetParam(ByVal param As ParameterPlaceholder, ByVal o As String)
        ' Delegates to the IDbDataParameter String overload, which turns an empty string into
        ' NULL.
        SetParam(param.DataParameter, o)
    End Sub

    Public Overridable Sub SetParam(ByVal param As ParameterPlaceholder, ByVal o As Object)
        Dim t As Type
        Dim dbTypeName As String
        Dim stringValue As String
        Dim separatorIndex As Integer
        Dim scale As Byte
        Dim precision As Byte

        ' Direction is reset to Input on every call, whatever it was before.
        param.DataParameter.Direction = ParameterDirection.Input

        If o Is Nothing OrElse o Is DBNull.Value Then
            SetParamNULL(param)
            Return
        End If

        ' Here an empty string stays an empty value, with Size 0, and is not turned into NULL.
        If TypeOf o Is String Then
            param.DataParameter.Value = o
            'Added for Firebird
            param.DataParameter.Size = CType(o, String).Length
            param.DataParameter.DbType = DbType.String
            Return
        End If

        If TypeOf o Is Int16 Then
            param.DataParameter.Value = o
            param.DataParameter.DbType = DbType.Int16
            Return
        End If
        If TypeOf o Is Int32 Then
            param.DataParameter.Value = o
            param.DataParameter.DbType = DbType.Int32
            Return
        End If
        If TypeOf o Is Int64 Then
            param.DataParameter.Value = o
            param.DataParameter.DbType = DbType.Int64
            Return
        End If

        ' Determine the closest base DbType
        ' necessary as no one implementer maps to DbType directly
        t = o.GetType
        ' Looks up the CLR type name in DbType, so Decimal, Double, DateTime, Boolean and Guid map
        ' directly. A name with no match, such as "Byte[]" or "Char", makes Enum.Parse throw; the
        ' exception is swallowed and DbType keeps whatever value it already had.
        dbTypeName = t.Name
        Try
            param.DataParameter.DbType = CType([Enum].Parse(_dbTypeType, dbTypeName), DbType)
        Catch e As Exception
        End Try

        Select Case param.DataParameter.DbType
            Case DbType.Currency, DbType.Decimal, DbType.Double, DbType.Single, DbType.VarNumeric
                'the most reliable way to determine necessary sql db specific precision and scale
                'convert to string and parse out length of tokens
                'assume all unknown numerical values use the period to denote fractional parts
                stringValue = o.ToString.Trim()
                ' For example, 123.45D becomes "123.45": the length 6 minus the separator gives
                ' precision 5, and 6 - 3 - 1 gives scale 2. The value 100 gives precision 3 and
                ' leaves scale unset.
                precision = CType(stringValue.Length, Byte)
                separatorIndex = stringValue.IndexOf("."c)
                If separatorIndex > 0 Then precision -= CType(1, Byte)
                param.DataParameter.Precision = precision
                If separatorIndex >= 0 Then param.DataParameter.Scale = CType(stringValue.Length - separatorIndex - 1, Byte)

            Case Else
        End Select

        ' The value is assigned last, after DbType, precision and scale are settled.
        param.DataParameter.Value = o
    End Sub

    Public Overridable Sub SetParam(ByVal param As IDbDataParameter, ByVal o As String)
        ' DbType is set to String even when the value ends up NULL. Size is the character count.
        param.DbType = DbType.String
        If (o = "") Then
            SetParamNULL(param)
        Else
            param.Value = o
            param.Size = o.Length
        End If
    End Sub

    Public Overridable Sub SetParamNULL(ByVal param As IDbDataParameter)
        ' Only the value changes. DbType, Size and Direction keep whatever they held.
        param.Value = System.DBNull.Value
    End Sub

    Public Overridable Sub SetParamNULL(ByVal param As ParameterPlaceholder)
        param.DataParameter.Value = System.DBNull.Value
    End Sub

    Public Function CreateINSqlFragment(ByVal predicate As String, ByVal values As System.Collections.IEnumerable) As SqlFragment
        Dim index As Integer
        Dim result As New SqlFragment
        Dim sb As New StringBuilder
        Dim s As String
        Dim ph As ParameterPlaceholder

        For Each s In values
            ' Each value goes through the String overload, so an empty value is bound as NULL.
            ph = Me.NewParameterValue(s)
            result.paramList.Add(ph)
            If (index > 0) Then
                sb.Append(" or ")
            End If
            sb.Append(predicate)
            sb.Append(" = ")
            sb.Append(ph.CommandToken)
            index += 1
        Next

        result.fragment = sb.ToString
        Return result
    End Function
#End Region

    ''' <summary>
    ''' The base version does nothing; a subclass overrides it to clear its provider's connection
    ''' pools.
    ''' </summary>
    Public Overridable Sub ReleaseObjectPool()
        ' This is the interface to the object pooling facility provided for
        ' free by providers such as Oracle and Sql Server
    End Sub
End Class
