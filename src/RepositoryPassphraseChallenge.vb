Public Class InvalidPasswordException
    Inherits Exception

End Class

''' <summary>
''' Encapsulates Encryption Settings object - which is stored encrypted as an XML block in any RepositoryObject
''' that also contains the ID of the password used to encrypt it (includes hints schemas metadata etc)
''' </summary>
''' <remarks>The schema for which this structure corresponds is stored in the Cryptography.xsd file</remarks>
Public Structure EncryptionSettings
    Public Cypher As CryptoProvider
    Private _ph As RepositoryObjectHandle

    Public Sub New(ByVal ph As RepositoryObjectHandle)
        Me.New()
        Me.PassphraseHandle = ph
        Me.Cypher = Replay.CryptoProvider.AES
    End Sub
    Public Sub New(ByVal ph As RepositoryObjectHandle, ByVal Cypher As CryptoProvider)
        Me.New()
        Me.PassphraseHandle = ph
        Me.Cypher = Cypher
    End Sub

    Public Property PassphraseHandle() As RepositoryObjectHandle
        Get
            Return Me._ph
        End Get
        Set(ByVal Value As RepositoryObjectHandle)
            Me._ph = Value
        End Set
    End Property

    Public Function IsEmpty() As Boolean
        Return Me.PassphraseHandle Is Nothing
    End Function

End Structure

''' <summary>
''' An object that persists a password - This is the purest example of a repository object outside of the master keys themselves
''' </summary>
''' <remarks>The repository object schema corresponds to an XSD in the schemas folder, search on SaveToXml for source of that schema</remarks>
Partial Public Class RepositoryPassphraseChallenge
    Inherits RepositoryObject

    Private _passwordHint As String

    Public Sub New()
        'no encryption - this implicitly allows for a bootstrap of all the other objects
    End Sub

    Public Property PasswordHint() As String
        Get
            Return Me._passwordHint
        End Get
        Set(ByVal Value As String)
            Me._passwordHint = Value
        End Set
    End Property


    ''' <summary>
    ''' We need this to ensure that stored passwords aren't readded to the password store
    ''' when we read them back.
    ''' </summary>
    ''' <remarks>This is sort of a compromise, can't see an elegant way of doing this</remarks>
    Public Overrides Sub Persist()
        If Me.ObjectState <> PersistanceStatus.Added Then
            Throw New ArgumentException("Cannot modify an existing password")
        End If
        MyBase.Persist()
    End Sub

    ''' <summary>
    ''' We need this to ensure that stored passwords arent encrypted
    ''' (we dont even hav enc settings defined for them)
    ''' </summary>
    ''' <remarks>Arguably tbhere should be the same encryption settings for everyhting in the rep</remarks>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property EncryptionSettings() As EncryptionSettings
        Get
            Dim es As New EncryptionSettings(New RepositoryObjectHandle(Me), CryptoProvider.AES)

            Return es
        End Get
        Set(ByVal Value As EncryptionSettings)
            'do nothing.
        End Set
    End Property

End Class
