''' <summary>
''' Keeps application settings as string key/value pairs inside a repository object, whose
''' identifier each subclass supplies. RespositoryStringPropertySet is that object: it holds a
''' StringPropertySet and adds no search terms. PropertiesRepositoryObject loads the object from the
''' default repository once and caches it in a shared field. Properties, Item and Remove then read
''' and change that cached set in memory, and the shared Persist writes it back. The overload that
''' takes a repository loads or builds a separate object on every call and never touches the cache.
''' </summary>
Public Class RespositoryStringPropertySet : Inherits RepositoryObject
    Public Properties As StringPropertySet = New StringPropertySet()
    Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As System.Collections.Generic.List(Of RepositorySearchAttribute)
        Return l
    End Function
End Class

Public MustInherit Class ApplicationPropertiesBase
    ''' <summary>
    ''' Shared by every subclass of this base, so whichever subclass first reads
    ''' PropertiesRepositoryObject decides the cached object for all of them.
    ''' </summary>
    Private Shared _repositoryProperties As RespositoryStringPropertySet
    Protected MustOverride ReadOnly Property PropertyRepositoryID As String
    Public ReadOnly Property PropertiesRepositoryObject As RespositoryStringPropertySet
        Get
            If _repositoryProperties Is Nothing Then
                ' Delegates to the repository overload, so a missing object becomes a new, unsaved
                ' one that is then cached.
                _repositoryProperties = Me.PropertiesRepositoryObject(Repository.DefaultRepository)
            End If
            Return _repositoryProperties
        End Get
    End Property

    Public ReadOnly Property PropertiesRepositoryObject(ByVal rep As Repository) As RespositoryStringPropertySet
        Get
            Dim o As RespositoryStringPropertySet = getPropertiesRepositoryObject(rep)
            ' A missing object yields a new object with repository and identifier set; a failed
            ' lookup throws. It is not cached here, so each call builds a fresh one.
            If o Is Nothing Then
                o = New RespositoryStringPropertySet
                o.Repository = rep
                o.Identifier = PropertyRepositoryID
            End If
            Return o
        End Get
    End Property

    Private Function getPropertiesRepositoryObject(ByVal rep As Repository) As RespositoryStringPropertySet
        Try
            Return rep.TryGetObject(PropertyRepositoryID)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Sub Persist(ByVal rep As Repository)
        Try
            ' Any exception, including when nothing has been cached yet, is logged through
            ' TraceLog and not rethrown.
            _repositoryProperties.Persist()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Public Function Properties() As StringPropertySet
        Return PropertiesRepositoryObject.Properties
    End Function

    Public Function Properties(ByVal rep As Repository) As StringPropertySet
        Try
            Return Me.PropertiesRepositoryObject(rep).Properties
        Catch ex As Exception
            ' Any failure while loading gives Nothing instead of throwing, unlike the
            ' parameterless overload, which lets exceptions escape.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads and writes go to the cached set. A missing key reads as Nothing, and setting an
    ''' existing key overwrites its value. Changes stay in memory until Persist is called.
    ''' </summary>
    Public Property Item(ByVal Key As String) As String
        Get
            Return Properties()(Key)
        End Get
        Set(ByVal value As String)
            Properties()(Key) = value
        End Set
    End Property

    ''' <summary>
    ''' Removes the property associated with the specified key
    ''' </summary>
    Public Sub Remove(ByVal key As String)
        Properties.Remove(key)
    End Sub
End Class

Public Class RepositoryProperties : Inherits ApplicationPropertiesBase
    Protected Overrides ReadOnly Property PropertyRepositoryID As String
        Get
            Return "RepositoryProperties"
        End Get
    End Property

    ''' <summary>
    ''' Each call returns a new instance, but every instance reaches the same shared cached
    ''' properties object.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As ApplicationPropertiesBase
        Get
            Return New RepositoryProperties
        End Get
    End Property
End Class
