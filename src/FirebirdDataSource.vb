' Describes a Firebird server reached over the network by address, port, database and user, and
' supports only the native driver. Driver choice, dialect, display name and the metadata provider
' all come from FirebirdDataSourceHelper, which it shares with FirebirdEmbeddedDataSource.
' ConnectionString assembles the settings with FbConnectionStringBuilder and fetches the password
' through DataSource.GetPassword, so building a connection string can prompt through
' PasswordProvider when no password is cached.
Imports System.Data.Odbc
Imports System.Data.OleDb
''' <summary>
''' Firebird specific DataSource information.
''' </summary>
Public Class FirebirdDataSource
    Inherits DataSource
    Implements INetworkLocation, IDatabase, IUsername
    Private _username As String
    Private _database As String
    Private _na As New NetworkAddress
    ''' <summary>
    ''' New sources start on port 3050, and the address is left unset.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Set some default values for common situations
        Me.NetworkLocation.Port = "3050"
    End Sub
#Region " IUsername implementation "
    Public Overloads Property Username() As String Implements IUsername.Username
        Get
            Return _username
        End Get
        Set(ByVal Value As String)
            _username = Value
        End Set
    End Property
#End Region
#Region " IDatabase implementation "
    Public Overloads Property Database() As String Implements IDatabase.Database
        Get
            Return _database
        End Get
        Set(ByVal Value As String)
            _database = Value
        End Set
    End Property
#End Region
#Region " INetworkLocation implementation "
    Public Overloads Property NetworkLocation() As NetworkAddress Implements INetworkLocation.NetworkLocation
        Get
            Return _na
        End Get
        Set(ByVal Value As NetworkAddress)
            _na = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Public fields initialised from FirebirdDataSourceHelper: no role, and the UNICODE_FSS
    ''' charset.
    ''' </summary>
    Public Role As String = FirebirdDataSourceHelper.DefaultRole
    Public Charset As String = FirebirdDataSourceHelper.DefaultCharset
    ''' <summary>
    ''' The connectionType argument is not used, since only the native driver exists for this
    ''' source.
    ''' </summary>
    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Dim csb As New FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder
        csb.UserID = Me.Username
        csb.ServerType = FirebirdSql.Data.FirebirdClient.FbServerType.Default
        csb.Password = GetPassword()
        csb.Database = Me.Database
        csb.DataSource = Me.NetworkLocation.Address
        csb.Charset = Charset
        ' A port that does not convert to Int32, such as an empty string or abc, is ignored and
        ' the builder keeps its own default; 3050 becomes 3050.
        Try
            csb.Port = CType(Me.NetworkLocation.Port, Int32)
        Catch ex As Exception
        End Try
        ' Firebird SQL dialect 3 is requested on every connection.
        csb.Dialect = 3
        csb.Role = Role

        Return csb.ConnectionString
    End Function
#Region " ToString overrides "
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return FirebirdDataSourceHelper.DataSourceTypeDisplayName()
    End Function
#End Region

#Region " DataSource required overrides "
    ''' <summary>
    ''' Only Native yields a factory; Ole and ODBC return Nothing because the base class's handling
    ''' is not used.
    ''' </summary>
    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Return FirebirdDataSourceHelper.AccessFactory(Me, conType)
    End Function
    Public Overrides Function LanguageFactory() As SqlDialect
        Return FirebirdDataSourceHelper.LanguageFactory()
    End Function
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return FirebirdDataSourceHelper.SupportedDrivers
        End Get
    End Property
    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return FirebirdDataSourceHelper.NewMetaDataCachingProvider(Me)
    End Function

#End Region

End Class
