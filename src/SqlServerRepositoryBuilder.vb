' Builds SQL Server repositories and the databases behind them. SqlServerRepositoryBuilder sends
' the whole bundled SQL Server script to the data source and wraps that data source in a
' Repository. SqlServerDatabaseBuilder assembles CREATE DATABASE text from FileSpec objects, whose
' ToString renders each file clause. CreateFilespec and the DefaultFilename helpers derive logical
' names and paths from a database name and file type.
Imports System
Imports System.IO
Imports System.Text
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Data.OleDb


Imports Replay.DataSource

Public Class SqlServerRepositoryBuilder
     Inherits DataSourceRepositoryBuilder

     Sub New(ByVal ds As DataSource)
         MyBase.New(ds)
     End Sub

     Public Overrides Function CreateRepository() As Repository
         ' The whole script is sent as a single command, not split into separate statements.
         Me.DataSource.AccessFactory.ExecuteCommand(RepositoryScriptSql("BuildRepositorySqlServer.sql"))
         Dim rp As New Repository(Me.DataSource)

         Return rp

     End Function

 End Class

 Public Class SqlServerDatabaseBuilder
     Public Enum FileType
         Data = 0
         Log = 1
         SecondaryData = 2
     End Enum

     Public Class FileGroup

     End Class

     Public Class FileSpec

         Public Primary As Boolean = True
         Public Name As String
         Public Filename As String
         Public SizeMb As Integer
         Public MaxSizeMb As Integer
         Public FileGrowthMb As Integer
         Public FileType As FileType
         Private _ceol As String = "," & vbCrLf

         ''' <summary>
         ''' With Name db_data, Filename C:\d\db.dbf and SizeMb 10, this gives "primary ", a line
         ''' break, then (name = db_data, filename = 'C:\d\db.dbf', size = 10Mb), with the items
         ''' joined by a comma and a line break.
         ''' </summary>
         Overrides Function ToString() As String
             Dim al As New ArrayList
             Dim sb As New StringBuilder

             If Primary Then
                 sb.Append("primary ")
             End If

             sb.Append(vbCrLf)
             sb.Append("(")
             If Name <> "" Then
                 al.Add("name = " + Name)
             End If

             ' The filename is always emitted; Nothing becomes empty quotes, and any single quote
             ' inside it is doubled for the SQL literal.
             al.Add("filename = '" + (Filename & "").Replace("'", "''") + "'")

             ' Zero or negative sizes are left out of the clause.
             If SizeMb > 0 Then
                 al.Add("size = " + (SizeMb.ToString + "Mb"))
             End If

             If MaxSizeMb > 0 Then
                 al.Add("maxsize = " + MaxSizeMb.ToString + "Mb")
             End If

             If FileGrowthMb > 0 Then
                 al.Add("filegrowth = " + FileGrowthMb.ToString + "Mb")
             End If

             sb.Append(String.Join(_ceol, CType(al.ToArray(GetType(String)), String())))

             sb.Append(")")
             Return sb.ToString
         End Function
     End Class

     ''' <summary>
     ''' For name shop, the result is "create database shop on &lt;data clause&gt; log on &lt;log
     ''' clause&gt;".
     ''' </summary>
     Shared Function CreateDatabaseCommand(ByVal name As String, ByVal dataFiles As FileSpec,
             ByVal logFiles As FileSpec) As String

         Dim sb As New StringBuilder()
         sb.Append("create database ")
         sb.Append(name)
         sb.Append(" on ")
         sb.Append(dataFiles.ToString)
         sb.Append(" log on ")
         sb.Append(logFiles.ToString)

         Return sb.ToString
     End Function

     Shared Sub DropDatabase(ByVal ds As DataSource, ByVal name As String)
         ' A failed drop, for example when no such database exists, is swallowed.
         Try
             ds.AccessFactory.ExecuteCommand("drop database " + name)
         Catch ex As Exception
             'non fatal
         End Try
     End Sub


     Shared Sub CreateDatabase(ByVal ds As DataSource, ByVal name As String,
            ByVal dataFiles As FileSpec, ByVal logFiles As FileSpec)

         Dim sql As String = CreateDatabaseCommand(name, dataFiles, logFiles)

         ds.AccessFactory.ExecuteCommand(sql)

     End Sub


     ''' <summary>
     ''' For dbName shop, rootPath C:\data and Data, this gives logical name shop_data, file
     ''' C:\data\shop.dbf and Primary True; Log gives shop_log and C:\data\shop.lbf with Primary
     ''' False.
     ''' </summary>
     Shared Function CreateFilespec(ByVal dbName As String, ByVal rootPath As String, ByVal type As FileType) As FileSpec
         Dim fs As New FileSpec()
         fs.Name = DefaultLogicalFilename(dbName, type)
         fs.Filename = IO.Path.Combine(rootPath, DefaultFilename(dbName, type))
         fs.FileType = type
         fs.Primary = (type = FileType.Data)
         Return fs
     End Function

     Shared Function DefaultFilename(ByVal dbname As String, ByVal type As FileType) As String
         Select Case type
             Case FileType.Data
                 Return dbname + ".dbf"
             Case FileType.Log
                 Return dbname + ".lbf"
             Case FileType.SecondaryData
                 Return dbname + ".nbf"
             Case Else
                 Return Nothing
         End Select
     End Function

     Shared Function DefaultLogicalFilename(ByVal dbname As String, ByVal type As FileType) As String
         Select Case type
             Case FileType.Data
                 Return dbname + "_data"
             Case FileType.Log
                 Return dbname + "_log"
             Case FileType.SecondaryData
                 Return dbname + "_data2"
             Case Else
                 Return Nothing
         End Select
     End Function

     ''' <summary>
     ''' Keeps the directory of the spec's current filename and swaps in the default name for its
     ''' type, so C:\data\old.dbf with dbname shop and type Data becomes C:\data\shop.dbf.
     ''' </summary>
     Shared Function DefaultFilename(ByVal fs As SqlServerDatabaseBuilder.FileSpec, ByVal dbname As String) As String
         Dim dir As String = IO.Path.GetDirectoryName(fs.Filename)

         Return IO.Path.Combine(dir, DefaultFilename(dbname, fs.FileType))
     End Function
 End Class
