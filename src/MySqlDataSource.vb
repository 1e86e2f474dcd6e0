''' <summary>
''' Describes a MySQL server by network address, catalog and username, with localhost and port 3306
''' filled in when blank. The native driver gets NativeMySqlDataAccessFactory and every other type
''' goes to the base AccessFactory; a generic SqlDialect serves both, and metadata comes from
''' ADOMetaDataCachingProvider. ConnectionString throws CommunityEditionException for every type.
''' </summary>
Public Class MySqlDataSource
	Inherits DataSource
	Implements INetworkLocation, ICatalog, IUsername

	Public Sub New()
		MyBase.New()
		' Same fallback as PostgreSQL, with the MySQL default port.
		If NetworkLocation.Address = "" Then NetworkLocation.Address = "localhost"
		If NetworkLocation.Port = "" Then NetworkLocation.Port = "3306"
	End Sub

#Region "Network Location"
	''' <summary>
	''' Created with the instance, so the constructor's localhost and port defaults have an address
	''' to fill; a NetworkAddress assigned later through the setter keeps its own blank values.
	''' </summary>
	Private _na As New NetworkAddress
	Public Property NetworkLocation() As NetworkAddress Implements INetworkLocation.NetworkLocation
		Get
			Return _na
		End Get
		Set(ByVal Value As NetworkAddress)
			_na = Value
		End Set
	End Property
#End Region
#Region "Catalog"
	Private _catalog As String
	Public Property Catalog() As String Implements ICatalog.Catalog
		Get
			Return _catalog
		End Get
		Set(ByVal Value As String)
			_catalog = Value
		End Set
	End Property
#End Region

	Private _username As String
	Public Property Username() As String Implements replay.IUsername.Username
		Get
			Return _username
		End Get
		Set(ByVal Value As String)
			_username = Value
		End Set
	End Property

	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
		' DriverTypeNative is the only type handled here; ODBC and any other value go to the base
		' factory.
		Select Case conType
			Case DriverTypeNative
				' As with Teradata, the native branch calls ConnectionString first and so
				' throws in this edition.
				Return New NativeMySqlDataAccessFactory(Me, Me.ConnectionString(conType))
			Case Else
				Return MyBase.AccessFactory(conType)
		End Select
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "MySQL"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			' MySQL offers only the native connector or ODBC, with no OLE DB option.
			Return New String() {DriverTypeNative, DriverTypeODBC}
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New SqlDialect
	End Function
	''' <summary>
	''' Uses ADOMetaDataCachingProvider over Me.Clone() whichever driver is selected.
	''' </summary>
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		Return New ADOMetaDataCachingProvider(Me.Clone())
	End Function
End Class
