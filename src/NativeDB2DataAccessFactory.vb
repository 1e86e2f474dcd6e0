' Connects the base factory to the IBM.Data.DB2 provider. It supplies DB2 connection, command,
' adapter and parameter objects, positional "?" placeholders with the plain counter name on the
' parameter, and blobs typed as DB2Type.Blob.
Imports System.Data, IBM.Data.DB2

Public Class NativeDB2DataAccessFactory
  Inherits DataAccessFactory

  Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
    MyBase.New(ds, connectionString)
  End Sub

  Public Overrides Function Command() As System.Data.IDbCommand
    Return New DB2Command
  End Function

  Public Overrides Function Connection() As System.Data.IDbConnection
    Return New DB2Connection(ConnectionString)
  End Function

  Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
    Return New DB2DataAdapter
  End Function

  Public Overrides Function DataParameter() As System.Data.IDbDataParameter
    Return New DB2Parameter
  End Function

  Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
    ' The name is ignored, so bound parameters match placeholders only by the order they were
    ' added.
    Return "?"
  End Function

  Public Overrides Function BindParameterParameterName(ByVal name As String) As String
    Return name
  End Function

  Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal o As Object, ByVal size As Integer)
    With CType(param, DB2Parameter)
      .DB2Type = DB2Type.Blob
      .Size = size
      .Value = o
    End With
  End Sub

  Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
    ' Removes every "?" character anywhere in the statement text.
    Return stmt.Replace("?", Nothing)
  End Function
End Class
