Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Text

Public Class SymmetricAlgorithmFactory

    Private Shared _randomGenerator As New RNGCryptoServiceProvider()

    Private _transform As SymmetricAlgorithm
    Private _cypher As CryptoProvider
    Private _IV As Byte() = {0}
    Private _Salt As Byte() = {0}

    Public Sub New(ByVal provider As CryptoProvider, ByVal password As String, ByVal saltBase64 As String, ByVal IVBase64 As String)
        _cypher = provider
        Me.SaltString = saltBase64
        Me.IVString = IVBase64
        _transform = CreateTransform(provider, password, Me.Salt, Me.IV)
    End Sub

    Public Sub New(ByVal provider As CryptoProvider, ByVal password As String, ByVal salt As Byte(), ByVal IV As Byte())
        _cypher = provider
        _Salt = salt
        _IV = IV
        _transform = CreateTransform(provider, password, salt, IV)
    End Sub
    Public Sub New(ByVal provider As CryptoProvider, ByVal password As String)
        Me.New(provider, password, False)
    End Sub
    Public Sub New(ByVal provider As CryptoProvider, ByVal password As String, ByVal zeros As Boolean)
        _cypher = provider
        _transform = CreateTransform(provider)
        If zeros Then
            _Salt = DirectCast(Array.CreateInstance(GetType(Byte), _transform.KeySize \ 8), Byte())
            _IV = DirectCast(Array.CreateInstance(GetType(Byte), _transform.BlockSize \ 8), Byte())
            _transform.IV = _IV
        Else
            _Salt = CreatePasswordSalt(_transform)
            _IV = _transform.IV
        End If
        _transform.Key = CreateSaltedPassword(_transform, password, _Salt)
    End Sub

    Public ReadOnly Property Transform() As SymmetricAlgorithm
        Get
            Return _transform
        End Get
    End Property

    Public ReadOnly Property Cypher() As CryptoProvider
        Get
            Return _cypher
        End Get
    End Property

    Public Property SaltString() As String
        Get
            Return System.Convert.ToBase64String(Me.Salt)
        End Get
        Set(ByVal Value As String)
            Me.Salt = Convert.FromBase64String(Value)
        End Set
    End Property

    Public Property IVString() As String
        Get
            Return System.Convert.ToBase64String(Me.IV)
        End Get
        Set(ByVal Value As String)
            Me.IV = Convert.FromBase64String(Value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Salt() As Byte()
        Get
            Return _Salt
        End Get
        Set(ByVal Value() As Byte)
            _Salt = Value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property IV() As Byte()
        Get
            Return _IV
        End Get
        Set(ByVal Value() As Byte)
            _IV = Value
        End Set
    End Property

    Public Shared Function CreateTransform(ByVal provider As CryptoProvider) As SymmetricAlgorithm
        Select Case provider
            Case CryptoProvider.AES
                Return New RijndaelManaged
            Case CryptoProvider.DES
                Return New DESCryptoServiceProvider
            Case CryptoProvider.TripleDES
                Return New TripleDESCryptoServiceProvider
            Case CryptoProvider.RC2
                Return New RC2CryptoServiceProvider
        End Select
        Return Nothing
    End Function


    Private Shared Function CreateTransform(ByVal provider As CryptoProvider, ByVal password As String, ByVal salt() As Byte, ByVal IV() As Byte) As SymmetricAlgorithm
        Dim t As SymmetricAlgorithm = CreateTransform(provider)
        t.IV = IV
        t.Key = CreateSaltedPassword(t, password, salt)
        Return t
    End Function


    ''' <summary>
    ''' Gets a random Salt Byte Array for Encoding from a Symmetric Algorithm instance (this must be stored with the repository entry)
    ''' the size of the key block is used to create new salt data fram the random generator
    ''' </summary>
    Public Shared Function CreatePasswordSalt(ByVal Transform As SymmetricAlgorithm) As Byte()
        'Need the Key size to generate salt data and generate it
        Dim Salt(Transform.KeySize \ 8 - 1) As Byte
        SymmetricAlgorithmFactory._randomGenerator.GetBytes(Salt)
        Return Salt
    End Function

    ''' <summary>
    ''' Returns a combined Password and Salt Value key bytes ready for passing to a Symmetric Algorithm instance
    ''' </summary>
    ''' <param name="Transform">The algorithm being used for encryption (used to get the key block size to generate private keyk from password)</param>
    ''' <param name="Password">The clear text password</param>
    ''' <param name="salt">The salt value</param>
    Public Shared Function CreateSaltedPassword(ByVal Transform As SymmetricAlgorithm, ByVal Password As String, ByVal Salt As Byte()) As Byte()
        Dim kd As New Rfc2898DeriveBytes(Password, Salt)
        Dim Key() As Byte = kd.GetBytes(Transform.KeySize \ 8)
        Return Key
    End Function

End Class
