''' <summary>
''' DB2 specific DataSource information.
''' </summary>
Public Class DB2DataSource
    Inherits DataSource
    Implements INetworkLocation, IDatabase, ICatalog, ISchema, IUsername
    Private _username As String
    Private _catalog As String
    Private _schema As String
    Private _database As String
    ''' <summary>
    ''' Created together with the object so the constructor can set the default port on it; the
    ''' NetworkLocation setter can replace it, and Equals compares it as a whole.
    ''' </summary>
    Private _na As New NetworkAddress
    Private _packageCollection As String
    ''' <summary>
    ''' Every new DB2 source starts on port 50000, and the address stays unset until assigned.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Set some default values for common situations
        Me.NetworkLocation.Port = "50000"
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
#Region " ISchema implementation "
    Public Overloads Property Schema() As String Implements ISchema.Schema
        Get
            Return _schema
        End Get
        Set(ByVal Value As String)
            _schema = Value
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
    ''' Stored only here: Equals, ToString and the search terms built by DataSource never read it.
    ''' </summary>
    Public Overloads Property PackageCollection() As String
        Get
            Return _packageCollection
        End Get
        Set(ByVal Value As String)
            _packageCollection = Value
        End Set
    End Property

#Region " DataSource required overrides "
    ''' <summary>
    ''' Native is handled here, while Ole, ODBC and any other value fall through to
    ''' DataSource.AccessFactory, which returns Nothing for unknown types.
    ''' </summary>
    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Select Case conType
            Case DriverTypeNative
                Return New NativeDB2DataAccessFactory(Me, ConnectionString(conType))
            Case Else
                Return MyBase.AccessFactory(conType)
        End Select
    End Function
    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Throw New CommunityEditionException
    End Function
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return "DB2"
    End Function
    ''' <summary>
    ''' The order matters for DataSource.AccessFactory(), which tries Native first, then Ole, then
    ''' ODBC when no ConnectionType is set.
    ''' </summary>
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return DriverTypesNativeOleODBC
        End Get
    End Property
    ''' <summary>
    ''' Uses the generic SqlDialect, whereas the Oracle, SQL Server and Firebird sources return
    ''' their own dialect classes.
    ''' </summary>
    Public Overrides Function LanguageFactory() As SqlDialect
        Return New SqlDialect
    End Function
    ''' <summary>
    ''' Metadata comes from the ADO provider built on a clone of this source, and
    ''' DataSource.MetaData caches it per group of equal sources.
    ''' </summary>
    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return New ADOMetaDataCachingProvider(DirectCast(Me.Clone, DataSource))
    End Function
#End Region
End Class
