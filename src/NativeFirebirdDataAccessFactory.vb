' Connects the base factory to the FirebirdSql client. It supplies Fb connection, command, adapter
' and parameter objects, writes "?" into the SQL while naming the parameter "@" plus the counter
' name, and sends blobs as FbDbType.Binary.
Imports System.Data

Public Class NativeFirebirdDataAccessFactory
  Inherits DataAccessFactory

  Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
    MyBase.New(ds, connectionString)
  End Sub

  Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
    Return "?"
  End Function

  Public Overrides Function BindParameterParameterName(ByVal name As String) As String
    ' For example, "p3" becomes the parameter name "@p3", while the SQL token stays "?".
    Return "@" & name
  End Function

  Public Overrides Function Command() As System.Data.IDbCommand
    Return New FirebirdSql.Data.FirebirdClient.FbCommand
  End Function

  Public Overrides Function Connection() As System.Data.IDbConnection
    Return New FirebirdSql.Data.FirebirdClient.FbConnection(ConnectionString)
  End Function

  Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
    Return New FirebirdSql.Data.FirebirdClient.FbDataAdapter
  End Function

  Public Overrides Function DataParameter() As System.Data.IDbDataParameter
    Return New FirebirdSql.Data.FirebirdClient.FbParameter
  End Function

  Public Overrides Sub ReleaseObjectPool()
    ' Clears every Firebird connection pool in the process, not only the pools used by this
    ' factory.
    FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools()
  End Sub

  Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal blob As Object, ByVal size As Integer)
    ' This override sets no Nothing check of its own; the value is assigned as given.
    With CType(param, FirebirdSql.Data.FirebirdClient.FbParameter)
      .FbDbType = FirebirdSql.Data.FirebirdClient.FbDbType.Binary
      .Value = blob
      .Size = size
    End With
  End Sub

  Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
    Return stmt.Replace("?", Nothing)
  End Function
End Class
