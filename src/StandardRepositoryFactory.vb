Imports System.IO

''' <summary>
''' The "Standard" repository: a .dwb (Data Work Book) file, which is a Firebird database opened
''' by the embedded server. New(file).CreateRepository builds a new file, replacing any file of
''' that name; OpenRepository binds to an existing one.
''' </summary>
Public Class StandardRepositoryFactory
    Inherits FirebirdEmbeddedRepositoryBuilder

    ''' <summary>
    ''' The embedded server is given the full path, so a name relative to the current folder also
    ''' works.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        MyBase.New(Path.GetFullPath(filename))
    End Sub

    ''' <summary>
    ''' A missing file throws FileNotFoundException, which the connection dialog answers by
    ''' offering to create it. Nothing else is checked here: Repository.VerifyStructure does that
    ''' when the repository is connected.
    ''' </summary>
    Public Shared Function OpenRepository(ByVal filename As String) As Repository
        Dim fullName As String = Path.GetFullPath(filename)
        If Not File.Exists(fullName) Then
            Throw New FileNotFoundException("There is no repository file " & fullName, fullName)
        End If
        Return New Repository(New FirebirdEmbeddedDataSource(fullName))
    End Function

End Class
