' Supplies OLE DB objects for the shared data-access base, using positional "?" placemarkers.
' Parameters therefore bind in the order they are added, and their names never reach the SQL.
' SetParam sets a parameter to a sized binary value, and StripParameterPlacemarkers deletes the
' placemarkers.
Option Strict On

Imports System.Data.OleDb

Public Class OleDbDataAccessFactory
    Inherits DataAccessFactory

    Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
        MyBase.New(ds, connectionString)
    End Sub

    Public Overrides Function Command() As System.Data.IDbCommand
        Return New OleDbCommand
    End Function

    Public Overrides Function Connection() As System.Data.IDbConnection
        Return New OleDbConnection(Me.ConnectionString)
    End Function

    Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
        Return New OleDbDataAdapter
    End Function

    Public Overrides Function DataParameter() As System.Data.IDbDataParameter
        Return New OleDbParameter
    End Function

    Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
        ' Every parameter yields the same "?", so the order of Parameters.Add calls must match the
        ' order of placemarkers in the statement.
        Return "?"
    End Function

    Public Overrides Function BindParameterParameterName(ByVal name As String) As String
        Return name
    End Function

    Public Overrides Sub ReleaseObjectPool()
        ' A static provider call, so it is not limited to connections made by this factory.
        OleDbConnection.ReleaseObjectPool()
    End Sub

    Public Overrides Sub SetParam(ByVal param As System.Data.IDbDataParameter, ByVal o As Object, ByVal size As Integer)
        Dim pp As OleDbParameter
        ' CType throws if the parameter is not an OleDbParameter.
        pp = CType(param, OleDbParameter)
        pp.OleDbType = OleDbType.Binary
        pp.Size = size
        pp.Value = o
    End Sub

    Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
        ' For example, "a = ? and b = ?" becomes "a =  and b = ".
        Return stmt.Replace("?", Nothing)
    End Function
End Class
