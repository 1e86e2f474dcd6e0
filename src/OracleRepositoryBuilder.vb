' Builds the Oracle repository from the bundled Oracle script. The Firebird script parser splits
' the script into statements, and each one runs in order as its own command on a single connection
' opened from the configured data source. The returned Repository reuses that same data source.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb


Imports Replay.DataSource

Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Isql

Public Class OracleRepositoryBuilder
    Inherits DataSourceRepositoryBuilder

    Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Public Overrides Function CreateRepository() As Repository

        Dim script As New FbScript(RepositoryScriptSqlStream("BuildRepositoryOracle.sql"))
        script.Parse()

        Dim cn As IDbConnection = DataSource.AccessFactory.OpenConnection()
        ' Statements run one at a time in script order; an exception from any of them ends the
        ' loop and propagates, leaving earlier statements applied.
        For i As Integer = 0 To script.Results.Count - 1
            Dim cm As IDbCommand
            cm = cn.CreateCommand
            cm.CommandText = script.Results(i).Text
            cm.ExecuteNonQuery()
        Next
        Dim rp As New Repository(Me.DataSource)

        Return rp
    End Function

    Private Sub BuildTablespace(ByVal ds As DataSource, ByVal name As String, ByVal dataFile As String,
            ByVal sizeMb As Integer, ByVal nextMb As Integer, ByVal segmentSizeMb As Integer)
        Dim sql As String
        sql = "create tablespace " & name & " dataFile '" & dataFile & "'" _
         & "size " & sizeMb & "M autoextend on next " & nextMb & "M " _
         & "extent management local uniform size " & segmentSizeMb & "M"
        ds.AccessFactory.ExecuteNonQueryCommand(sql)
    End Sub

    Public Shared Function NewDataSource() As OracleDataSource
        Dim ds As New OracleDataSource()
        ds.ConnectionType = DataSource.DriverTypeNative
        Return ds
    End Function

End Class
