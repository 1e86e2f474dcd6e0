Imports System.IO

''' <summary>
''' Builds a new, empty repository: a subclass creates the repository's tables in its store and
''' returns the Repository bound to it. The build scripts are embedded resources of this assembly,
''' read through ResourceHelper.
''' </summary>
Public MustInherit Class RepositoryBuilder
    Inherits ResourceHelper

    Public MustOverride Function CreateRepository() As Repository

    ''' <summary>
    ''' The script text for FbScript, which takes a String in FirebirdClient 10.x (older clients
    ''' took a reader, hence the name).
    ''' </summary>
    Protected Shared Function RepositoryScriptSqlStream(ByVal scriptName As String) As String
        Return RepositoryScriptSql(scriptName)
    End Function

    ''' <summary>
    ''' The whole text of the embedded script "&lt;assembly name&gt;.scriptName".
    ''' </summary>
    Protected Shared Function RepositoryScriptSql(ByVal scriptName As String) As String
        Using reader As TextReader = OpenEmbeddedResourceReader(scriptName)
            Return reader.ReadToEnd()
        End Using
    End Function

End Class
