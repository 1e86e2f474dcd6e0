' Creates a fresh embedded Firebird repository file and wraps it in a Repository. CreateRepository
' first clears the Firebird connection pools so no pooled connection keeps the file open. It then
' deletes the old file with retries, creates an empty database at the same path, and runs the
' bundled Firebird build script against it. The DataSource field set by the base constructor
' supplies the path when no filename is given.
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb


Imports Replay.DataSource

Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Isql

Public MustInherit Class DataSourceRepositoryBuilder
    Inherits RepositoryBuilder

    Public DataSource As DataSource

    Sub New(ByVal ds As DataSource)
        Me.DataSource = ds
    End Sub
End Class

Public Class FirebirdEmbeddedRepositoryBuilder
    Inherits DataSourceRepositoryBuilder

    Sub New(ByVal filename As String)
        MyBase.New(New FirebirdEmbeddedDataSource(filename))
    End Sub

    Private Shared Sub ShutDownEmbeddedRepository(ByVal filename As String)
        ShutDownEmbeddedRepository(New FirebirdEmbeddedDataSource(filename))
    End Sub

    ''' <summary>
    ''' Clears every Firebird connection pool in the process; the data source passed in is not
    ''' consulted.
    ''' </summary>
    Public Shared Sub ShutDownEmbeddedRepository(ByVal ds As DataSource)
        'dispose of embedded  server instance
        FbConnection.ClearAllPools()

    End Sub

    Shared Sub DeleteFile(ByVal filename As String, ByVal waitTime As Integer)

        ' Counts down from waitTime to 0, so a waitTime of 10 gives up to 11 attempts with a
        ' one-second sleep after each failure; only a failure on the last attempt is rethrown.
        For i As Integer = (waitTime) To 0 Step -1
            Try
                File.Delete(filename)
            Catch ex As Exception
                If i = 0 Then
                    Throw ex
                Else
                    TraceLog.LogTrace("Waiting to delete " + filename + " " + i.ToString + " seconds remaining")
                    Threading.Thread.Sleep(1000)
                End If
                Continue For
            End Try
            Exit For
        Next
    End Sub

    Public Overrides Function CreateRepository() As Repository

        Return CreateRepository(CType(Me.DataSource, FirebirdEmbeddedDataSource).DataSourcePath.Path)
    End Function

    Public Overloads Function CreateRepository(ByVal filename As String) As Repository

        ' Failures in the shutdown and delete steps are only logged, so database creation below is
        ' still attempted.
        Try
            ShutDownEmbeddedRepository(filename)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
        Try
            DeleteFile(filename, 10)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try

        Dim eds As New FirebirdEmbeddedDataSource(filename)
        Dim cn As FbConnection = DirectCast(eds.AccessFactory.Connection, FbConnection)

        ' Page size 4096, forced writes on and overwrite on, so a file that survived the delete is
        ' replaced rather than causing a failure.
        FbConnection.CreateDatabase(cn.ConnectionString, 4096, True, True)

        cn.Open()
        Dim script As New FbScript(RepositoryScriptSqlStream("BuildRepositoryFirebird.sql"))
        script.Parse()
        Dim be As New FbBatchExecution(cn)
        be.AppendSqlStatements(script)
        ' The parsed statements run as one batch on the open connection with auto-commit enabled;
        ' the Repository returned is built on this new data source.
        be.Execute(True)
        cn.Close()

        Dim rp As New Repository(eds)

        Return rp
    End Function
End Class
