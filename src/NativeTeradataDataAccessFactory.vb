' Connects the base factory to the Teradata client provider. It supplies Td connection, command,
' adapter and parameter objects, uses positional "?" placeholders with the plain counter name on
' the parameter, and removes placeholders by deleting "?".
Imports System.Data
Imports Teradata.Client.Provider

Public Class NativeTeradataDataAccessFactory
  Inherits DataAccessFactory

  Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
    MyBase.New(ds, connectionString)
  End Sub

  Public Overrides Function Command() As System.Data.IDbCommand
    Return New TdCommand
  End Function

  Public Overrides Function Connection() As System.Data.IDbConnection
    Return New TdConnection(ConnectionString)
  End Function

  Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
    Return New TdDataAdapter
  End Function

  Public Overrides Function DataParameter() As System.Data.IDbDataParameter
    Return New TdParameter
  End Function

  Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
    ' The name is ignored, so parameters are matched to placeholders by the order they are added.
    Return "?"
  End Function

  Public Overrides Function BindParameterParameterName(ByVal name As String) As String
    Return name
  End Function

  Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal o As Object, ByVal size As Integer)
    With CType(param, TdParameter)
      .ProviderSpecificValue = TdType.Blob
      .Size = size
      .Value = o
    End With
  End Sub

  Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
    Return stmt.Replace("?", Nothing)
  End Function
End Class
