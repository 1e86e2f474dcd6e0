Imports System.IO

''' <summary>
''' A Standard repository in a folder of its own, made the way File > New makes one, and removed
''' again by Dispose.
''' </summary>
Public Class TestRepository
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "replay-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly FileName As String
    Public Repository As Repository

    Public Sub New()
        Directory.CreateDirectory(Folder)
        FileName = Path.Combine(Folder, "test.dwb")
        Repository = New StandardRepositoryFactory(FileName).CreateRepository()
        Replay.Repository.DefaultRepository = Repository
    End Sub

    ''' <summary>Stores a new folder with the description given.</summary>
    Public Function NewFolder(ByVal description As String) As RepositoryFolder
        Dim f As New RepositoryFolder
        f.Description = description
        f.Repository = Repository
        f.Persist()
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Repository.ReleaseDataSource()
        FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools()
        Directory.Delete(Folder, True)
    End Sub
End Class
