Imports System.Data
Imports System.Data.SqlServerCe

''' <summary>
''' Supplies SQL Server Compact commands, connections, adapters and parameters for the connection
''' string given at construction. Bind points are named: the statement placemarker and the parameter
''' name are both "@" plus the name, unlike the Firebird factory's positional "?".
''' </summary>
Public Class NativeSqlServerCompactDataAccessFactory
  Inherits DataAccessFactory

  Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
    MyBase.New(ds, connectionString)
  End Sub

  Public Overrides Function Command() As System.Data.IDbCommand
    Return New SqlCeCommand
  End Function

  Public Overrides Function Connection() As System.Data.IDbConnection
    Return New SqlCeConnection(ConnectionString)
  End Function

  Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
    Return New SqlCeDataAdapter
  End Function

  Public Overrides Function DataParameter() As System.Data.IDbDataParameter
    Return New SqlCeParameter
  End Function

  Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
    Return "@" & name
  End Function

  Public Overrides Function BindParameterParameterName(ByVal name As String) As String
    Return "@" & name
  End Function

  Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
    ' Removes "@" plus a run of letters, digits and underscores, so "@a_b" is removed whole.
    Return System.Text.RegularExpressions.Regex.Replace(stmt, "\@[a-zA-Z0-9_]+", "")
  End Function
End Class
