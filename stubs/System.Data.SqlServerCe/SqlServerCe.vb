' Stand-in for Microsoft SQL Server Compact's ADO.NET provider (System.Data.SqlServerCe), written
' from Replay's caller (src/NativeSqlServerCompactDataAccessFactory.vb). The
' engine can't be had here, so these are plain System.Data.Common classes with no engine behind
' them: a connection, command, data adapter and parameter can be made and filled in as the
' caller does, but opening the connection fails with a plain message, and so does anything that
' would need an open one.

Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common

Namespace System.Data.SqlServerCe

    Friend Module Unavailable
        Friend Const Message As String =
            "The SQL Server Compact engine isn't available: this build of Replay has no SQL Server Compact provider, so a SQL Server Compact (.sdf) database can't be opened."

        Friend Function NewException() As Exception
            Return New NotSupportedException(Message)
        End Function
    End Module

    ''' <summary>A connection that can never be opened: Open throws NotSupportedException.</summary>
    Public NotInheritable Class SqlCeConnection
        Inherits DbConnection

        Private _connectionString As String

        Public Sub New(ByVal connectionString As String)
            _connectionString = If(connectionString, "")
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim b As New DbConnectionStringBuilder()
                Try
                    b.ConnectionString = _connectionString
                Catch ex As ArgumentException
                    Return ""
                End Try
                Dim v As Object = Nothing
                If b.TryGetValue("Data Source", v) AndAlso v IsNot Nothing Then Return v.ToString()
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Throw NewException()
            End Get
        End Property

        ''' <summary>Always Closed.</summary>
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return ConnectionState.Closed
            End Get
        End Property

        ''' <summary>Always throws NotSupportedException: the engine isn't available.</summary>
        Public Overrides Sub Open()
            Throw NewException()
        End Sub

        ''' <summary>Does nothing: the connection is never open.</summary>
        Public Overrides Sub Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw NewException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Throw NewException()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Dim cmd As New SqlCeCommand()
            cmd.Connection = Me
            Return cmd
        End Function
    End Class

    ''' <summary>A command that holds its text and parameters; executing it throws NotSupportedException.</summary>
    Public NotInheritable Class SqlCeCommand
        Inherits DbCommand

        Private _commandText As String = ""
        Private _commandTimeout As Integer = 30
        Private _commandType As CommandType = CommandType.Text
        Private _connection As SqlCeConnection
        Private _transaction As DbTransaction
        Private _updatedRowSource As UpdateRowSource = UpdateRowSource.Both
        Private _designTimeVisible As Boolean = True
        ''' <summary>
        ''' Parameters is reached only through the DbCommand base as a DbParameterCollection, unlike
        ''' the provider, whose command exposes a public SqlCeParameterCollection with overloads
        ''' such as Add(name, SqlDbType).
        ''' </summary>
        Private ReadOnly _parameters As New SqlCeParameterCollection()

        Public Sub New()
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return _commandText
            End Get
            Set(ByVal value As String)
                _commandText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return _commandTimeout
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException(NameOf(value))
                _commandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return _commandType
            End Get
            Set(ByVal value As CommandType)
                _commandType = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return _designTimeVisible
            End Get
            Set(ByVal value As Boolean)
                _designTimeVisible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return _updatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                _updatedRowSource = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As DbConnection)
                If value IsNot Nothing AndAlso Not TypeOf value Is SqlCeConnection Then
                    Throw New ArgumentException("The connection must be a SqlCeConnection.", NameOf(value))
                End If
                _connection = DirectCast(value, SqlCeConnection)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal value As DbTransaction)
                _transaction = value
            End Set
        End Property

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
            Throw NewException()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlCeParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Throw NewException()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Throw NewException()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Throw NewException()
        End Function
    End Class

    ''' <summary>A data adapter over SqlCeCommands; filling fails where the connection can't open.</summary>
    Public NotInheritable Class SqlCeDataAdapter
        Inherits DbDataAdapter

        ''' <summary>
        ''' Only a parameterless constructor is here, while the provider's adapter also takes a
        ''' select command, or command text with a connection, so set SelectCommand through the
        ''' DbDataAdapter base; Fill then opens the closed connection, which throws
        ''' NotSupportedException.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

    ''' <summary>A parameter: name, type, size, direction and value, held as set.</summary>
    Public NotInheritable Class SqlCeParameter
        Inherits DbParameter

        ''' <summary>
        ''' There is no SqlDbType property or typed constructor here, unlike the provider's
        ''' parameter, which keeps SqlDbType and DbType in step, so only DbType can be set.
        ''' </summary>
        Private _dbType As DbType = DbType.Object
        Private _direction As ParameterDirection = ParameterDirection.Input
        Private _isNullable As Boolean
        Private _parameterName As String = ""
        Private _size As Integer
        Private _sourceColumn As String = ""
        Private _sourceColumnNullMapping As Boolean
        Private _sourceVersion As DataRowVersion = DataRowVersion.Current
        Private _value As Object

        Public Sub New()
        End Sub

        Public Overrides Property DbType As DbType
            Get
                Return _dbType
            End Get
            Set(ByVal value As DbType)
                _dbType = value
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            _dbType = DbType.Object
        End Sub

        Public Overrides Property Direction As ParameterDirection
            Get
                Return _direction
            End Get
            Set(ByVal value As ParameterDirection)
                _direction = value
            End Set
        End Property

        Public Overrides Property IsNullable As Boolean
            Get
                Return _isNullable
            End Get
            Set(ByVal value As Boolean)
                _isNullable = value
            End Set
        End Property

        Public Overrides Property ParameterName As String
            Get
                Return _parameterName
            End Get
            Set(ByVal value As String)
                _parameterName = If(value, "")
            End Set
        End Property

        Public Overrides Property Size As Integer
            Get
                Return _size
            End Get
            Set(ByVal value As Integer)
                _size = value
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return _sourceColumn
            End Get
            Set(ByVal value As String)
                _sourceColumn = If(value, "")
            End Set
        End Property

        Public Overrides Property SourceColumnNullMapping As Boolean
            Get
                Return _sourceColumnNullMapping
            End Get
            Set(ByVal value As Boolean)
                _sourceColumnNullMapping = value
            End Set
        End Property

        Public Overrides Property SourceVersion As DataRowVersion
            Get
                Return _sourceVersion
            End Get
            Set(ByVal value As DataRowVersion)
                _sourceVersion = value
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                ' Setting Value leaves DbType as it was (Object unless set), whereas the
                ' provider's parameter infers its type from the value when none was given.
                _value = value
            End Set
        End Property
    End Class

    ''' <summary>The parameters of a SqlCeCommand (reached through SqlCeCommand.Parameters).</summary>
    Friend NotInheritable Class SqlCeParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of SqlCeParameter)
        Private ReadOnly _sync As New Object()

        Private Shared Function Cast(ByVal value As Object) As SqlCeParameter
            Dim p As SqlCeParameter = TryCast(value, SqlCeParameter)
            If p Is Nothing Then Throw New InvalidCastException("Only SqlCeParameter objects can be added.")
            Return p
        End Function

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _sync
            End Get
        End Property

        Public Overrides Function Add(ByVal value As Object) As Integer
            _items.Add(Cast(value))
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            If values Is Nothing Then Throw New ArgumentNullException(NameOf(values))
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            DirectCast(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("No parameter named " & parameterName & ".")
            Return _items(i)
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Dim p As SqlCeParameter = TryCast(value, SqlCeParameter)
            If p Is Nothing Then Return -1
            Return _items.IndexOf(p)
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            For i As Integer = 0 To _items.Count - 1
                If String.Equals(_items(i).ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            _items.Insert(index, Cast(value))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            _items.Remove(Cast(value))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("No parameter named " & parameterName & ".")
            _items.RemoveAt(i)
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            _items(index) = Cast(value)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("No parameter named " & parameterName & ".")
            _items(i) = Cast(value)
        End Sub
    End Class

End Namespace
