Option Strict On

Imports System
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

''' <summary>
''' Hands out SQL Server client objects; every call builds a new instance, and only Connection is
''' given the stored connection string.
''' </summary>
Public Class NativeSqlServerDataAccessFactory
    Inherits DataAccessFactory

    Public Sub New(ByVal ds As DataSource, ByVal connectionString As String)
        MyBase.New(ds, connectionString)
    End Sub

    Public Overrides Function Command() As System.Data.IDbCommand
        Return New System.Data.SqlClient.SqlCommand
    End Function

    Public Overrides Function Connection() As System.Data.IDbConnection
        Return New System.Data.SqlClient.SqlConnection(Me.ConnectionString)
    End Function

    Public Overrides Function DataAdapter() As System.Data.IDbDataAdapter
        Return New System.Data.SqlClient.SqlDataAdapter
    End Function

    Public Overrides Function DataParameter() As System.Data.IDbDataParameter
        Return New System.Data.SqlClient.SqlParameter
    End Function

    Public Overrides Function BindParameterCommandPlacemarker(ByVal name As String) As String
        Return "@" & name
    End Function

    Public Overrides Function BindParameterParameterName(ByVal name As String) As String
        Return "@" & name
    End Function

    Public Overrides Function StripParameterPlacemarkers(ByVal stmt As String) As String
        ' Deletes each "@" plus its run of letters, digits and underscores: "WHERE id = @id"
        ' becomes "WHERE id = ".
        Return Regex.Replace(stmt, "\@[a-zA-Z0-9_]+", "")
    End Function
End Class
