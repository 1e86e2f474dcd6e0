''' <summary>
''' Like MySqlDataSource, it offers a native driver type.
''' </summary>
Public Class TeradataDataSource
	Inherits DataSource
	Implements IDatabase, ICatalog, ISchema, IUsername
	Implements IIntegratedSecurity
	''' <summary>
	''' Database, Catalog, Schema, Username and UseIntegratedSecurity only store what is set, with
	''' no checks; ConnectionString throws before reading any of them.
	''' </summary>
	Private _database As String

	Public Property Database() As String Implements IDatabase.Database
		Get
			Return _database
		End Get
		Set(ByVal Value As String)
			_database = Value
		End Set
	End Property

	Private _catalog As String
	Public Property Catalog() As String Implements ICatalog.Catalog
		Get
			Return _catalog
		End Get
		Set(ByVal Value As String)
			_catalog = Value
		End Set
	End Property

	Private _schema As String
	Public Property Schema() As String Implements ISchema.Schema
		Get
			Return _schema
		End Get
		Set(ByVal Value As String)
			_schema = Value
		End Set
	End Property
	Private _username As String
	Public Property Username() As String Implements IUsername.Username
		Get
			Return _username
		End Get
		Set(ByVal Value As String)
			_username = Value
		End Set
	End Property

	''' <summary>
	''' Left unset this is False, so integrated security is off unless it is enabled.
	''' </summary>
	Private _integratedSecurity As Boolean
	Public Property UseIntegratedSecurity() As Boolean Implements IIntegratedSecurity.UseIntegratedSecurity
		Get
			Return Me._integratedSecurity
		End Get
		Set(ByVal Value As Boolean)
			Me._integratedSecurity = Value
		End Set
	End Property

	''' <summary>
	''' Throws CommunityEditionException for every connection type, so any path that asks this
	''' source for a connection string fails here, the native case in AccessFactory included.
	''' </summary>
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	''' <summary>
	''' conType picks the factory; DriverTypeNative is the only case this class handles itself.
	''' </summary>
	Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
		Select Case conType
			Case DriverTypeNative
				' ConnectionString is evaluated before the factory is built, so picking the
				' native driver throws CommunityEditionException here. Other driver types go
				' to DataSource.AccessFactory.
				Return New NativeTeradataDataAccessFactory(Me, Me.ConnectionString(conType))
			Case Else
				Return MyBase.AccessFactory(conType)
		End Select
	End Function
	''' <summary>
	''' Fixed text, the same for every instance whatever its settings.
	''' </summary>
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Teradata"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesNativeOleODBC
		End Get
	End Property
	''' <summary>
	''' A new dialect object is returned on each call, so callers of this method never share one.
	''' </summary>
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New TeradataSqlDialect
	End Function
	''' <summary>
	''' ODBC-style metadata reader, the same one MySQL and ODBC generic sources use.
	''' </summary>
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider

		Return New ADOMetaDataCachingProvider(Me.Clone())
	End Function
End Class
