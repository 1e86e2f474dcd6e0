' Connects the base factory to the MySql.Data client. It supplies MySql connection, command,
' adapter and parameter objects, writes named "@" placeholders into the SQL, and types blobs as
' MySqlDbType.Blob.
Imports System.Data, MySql.Data.MySqlClient

Public Class NativeMySqlDataAccessFactory
  Inherits DataAccessFactory

  Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
    MyBase.New(ds, connectionString)
  End Sub

  Public Overrides Function Command() As System.Data.IDbCommand
    Return New MySqlCommand
  End Function

  Public Overrides Function Connection() As System.Data.IDbConnection
    Return New MySqlConnection(ConnectionString)
  End Function

  Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
    Return New MySqlDataAdapter
  End Function

  Public Overrides Function DataParameter() As System.Data.IDbDataParameter
    Return New MySqlParameter
  End Function

  Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
    ' The token carries the "@" while the parameter name does not. For example, "p3" gives "@p3"
    ' in the SQL and "p3" on the parameter.
    Return "@" & name
  End Function

  Public Overrides Function BindParameterParameterName(ByVal name As String) As String
    Return name
  End Function

  Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal o As Object, ByVal size As Integer)
    ' Blob parameters always take MySqlDbType.Blob, with the caller's size.
    With CType(param, MySqlParameter)
      .MySqlDbType = MySqlDbType.Blob
      .Size = size
      .Value = o
    End With
  End Sub

  Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
    ' Strips "@" plus a run of letters, digits and underscores; "x = @id_1" becomes "x = ".
    Return System.Text.RegularExpressions.Regex.Replace(stmt, "\@[a-zA-Z0-9_]+", "")
  End Function
End Class
