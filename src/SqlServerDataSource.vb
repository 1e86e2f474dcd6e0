''' <summary>
''' Microsoft SQL-Server specific DataSource information.
''' </summary>
Public Class SqlServerDataSource
    Inherits DataSource
    Implements IIntegratedSecurity, INetworkLocation, IUsername, ICatalog

    ''' <summary>
    ''' No database or schema is stored, so Equals and ToString see only address, catalog, username
    ''' and integrated security.
    ''' </summary>
    Private _username As String
    Private _catalog As String
    ''' <summary>
    ''' Created together with the object so New can set the default address and port on it.
    ''' </summary>
    Private _na As New NetworkAddress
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
#Region " ICatalog implementation "
    Public Overloads Property Catalog() As String Implements ICatalog.Catalog
        Get
            Return _catalog
        End Get
        Set(ByVal Value As String)
            _catalog = Value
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
    ''' New sources point at (local) on port 1433.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Set some default values for common situations
        Me.NetworkLocation.Address = "(local)"
        Me.NetworkLocation.Port = "1433"
    End Sub

#Region " IIntegratedSecurity "
    ''' <summary>
    ''' When True, Equals stops comparing usernames and ToString shows "using integrated security"
    ''' instead of the user.
    ''' </summary>
    Private _integratedSecurity As Boolean
    Public Overloads Property UseIntegratedSecurity() As Boolean Implements IIntegratedSecurity.UseIntegratedSecurity
        Get
            Return _integratedSecurity
        End Get
        Set(ByVal Value As Boolean)
            _integratedSecurity = Value
        End Set
    End Property
#End Region

#Region " DataSource "
    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Throw New CommunityEditionException
    End Function
    ''' <summary>
    ''' Native is handled here; Ole, ODBC and other values go to DataSource.AccessFactory.
    ''' </summary>
    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Select Case conType
            Case DriverTypeNative
                Return New NativeSqlServerDataAccessFactory(Me, ConnectionString(conType))
            Case Else
                Return MyBase.AccessFactory(conType)
        End Select
    End Function
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return "SQL Server"
    End Function
    ''' <summary>
    ''' Native comes first, so AccessFactory() without a ConnectionType prefers the native driver
    ''' when PlatformDriverManager knows one.
    ''' </summary>
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return DriverTypesNativeOleODBC
        End Get
    End Property
    Public Overrides Function LanguageFactory() As SqlDialect
        Return New SqlServerSqlDialect
    End Function
    ''' <summary>
    ''' DataSource.MetaData keeps the result per equal source, so this runs once for each group of
    ''' equal SQL Server sources.
    ''' </summary>
    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return New SqlServerMetaDataCachingProvider(DirectCast(Me.Clone, DataSource))
    End Function

#End Region

End Class
