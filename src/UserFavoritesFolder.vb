''' <summary>
''' Finds or creates the current OS user's favorites folder in a repository. Its identifier and
''' description are both built from Environment.UserName. The shared LastCreateTime records when
''' this process last created the folder.
''' </summary>
Public Class UserFavoritesFolder

    Public Sub New()
    End Sub

    Public Shared ReadOnly Property Folder(ByVal rep As Repository) As RepositoryFolder
        Get
            ' Looks the folder up by its per-user identifier; the folder is created and persisted
            ' only when the lookup returns Nothing.
            Dim t As RepositoryFolder = rep.TryGetObject(UserFavoritesRepositoryId)
            If t Is Nothing Then
                t = New RepositoryFolder
                t.Description = UserFavoritesDescription()
                t.Repository = rep
                t.Identifier = UserFavoritesRepositoryId()
                t.Persist()
                ' Set only on creation, so it keeps its default value if the folder already
                ' existed.
                LastCreateTime = t.CreationDate
            End If
            ' Set again on each access, but not persisted here.
            t.Description = UserFavoritesDescription() 'ensure user name hasn't changed
            Return t
        End Get
    End Property

    Public Shared LastCreateTime As Date
    Public Shared Sub ChangeEncryptionSettingsToDefault(ByVal rep As Repository)
        Try
            ' Applies the repository's default encryption settings to the favorites object; any
            ' failure is ignored.
            rep.ChangeEncryptionSettings(rep.TryGetObject(UserFavoritesRepositoryId), _
             rep.DefaultEncryptionSettings)
        Catch ex As Exception 'most commonly, making favourites, a RepositoryService object, unreadable.  :)
        End Try
    End Sub

    Public Shared Function UserFavoritesRepositoryId() As String
        ' With user name "alice", this gives "aliceFavorites" and the description "alice's
        ' Favorites".
        Return Environment.UserName & "Favorites"
    End Function
    Public Shared Function UserFavoritesDescription() As String
        Return Environment.UserName & "'s Favorites"
    End Function

End Class
