' Supplies Oracle-specific objects for the shared data-access base. Each factory call returns a
' new OracleClient command, connection, adapter or parameter. The bind helpers write named ":name"
' placemarkers into SQL, while the parameter object keeps the bare name. SetParam turns a
' parameter from DataParameter into a sized binary large object, and StripParameterPlacemarkers
' removes what BindParameterCommandPlacemarker wrote.
Option Strict On

Imports System
Imports System.Text.RegularExpressions
Imports System.Data.OracleClient

Public Class NativeOracleDataAccessFactory
    Inherits DataAccessFactory

    Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
        MyBase.New(ds, connectionString)
    End Sub

    Public Overrides Function Command() As System.Data.IDbCommand
        Return New System.Data.OracleClient.OracleCommand
    End Function

    Public Overrides Function Connection() As System.Data.IDbConnection
        ' Nothing is opened here: each call builds a fresh connection from the base class's
        ' connection string, and the caller opens and disposes it.
        Return New System.Data.OracleClient.OracleConnection(Me.ConnectionString)
    End Function

    Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
        Return New System.Data.OracleClient.OracleDataAdapter
    End Function

    Public Overrides Function DataParameter() As System.Data.IDbDataParameter
        Return New System.Data.OracleClient.OracleParameter
    End Function

    Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
        ' Oracle binds by name, so for "id" the SQL text gets ":id" while
        ' BindParameterParameterName keeps the parameter named "id".
        Return ":" & name
    End Function

    Public Overrides Function BindParameterParameterName(ByVal name As String) As String
        Return name
    End Function

    Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal o As Object, ByVal size As Integer)
        Dim pp As OracleParameter
        ' CType throws InvalidCastException if the parameter came from another provider's factory.
        pp = CType(param, OracleParameter)
        pp.OracleType = OracleType.Blob
        pp.Size = size
        pp.Value = o
    End Sub

    ''' <summary>
    ''' Removes each colon followed by letters, digits or underscores. For example, "where id =
    ''' :p3" becomes "where id = ".
    ''' </summary>
    Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
        Return Regex.Replace(stmt, "\:[a-zA-Z0-9_]+", "")
    End Function
End Class
