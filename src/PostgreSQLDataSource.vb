''' <summary>
''' Describes a PostgreSQL server by network address, catalog, schema and username, with localhost
''' and port 5432 filled in when blank. Only ODBC is offered as a driver and statements use a
''' generic SqlDialect. ConnectionString throws CommunityEditionException for every connection type.
''' </summary>
Public Class PostgreSQLDataSource
	Inherits DataSource
	Implements INetworkLocation, ICatalog, ISchema, IUsername

	''' <summary>
	''' A NetworkAddress assigned later through NetworkLocation keeps its own blank address or port;
	''' the localhost and 5432 defaults apply only at construction.
	''' </summary>
	Private _na As New NetworkAddress

	Public Sub New()
		MyBase.New()
		' Field initializers have run by this point, so NetworkLocation is set. A blank or
		' Nothing address or port falls back to the local PostgreSQL default.
		If NetworkLocation.Address = "" Then NetworkLocation.Address = "localhost"
		If NetworkLocation.Port = "" Then NetworkLocation.Port = "5432"
	End Sub
	Public Property NetworkLocation() As NetworkAddress Implements INetworkLocation.NetworkLocation
		Get
			Return _na
		End Get
		Set(ByVal Value As NetworkAddress)
			_na = Value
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
		Set(ByVal value As String)
			_schema = value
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


	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function

	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "PostgreSQL"
	End Function
	''' <summary>
	''' Only the ODBC list, unlike the OLE DB and ODBC pair offered by the Informix and generic
	''' sources.
	''' </summary>
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesODBC
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New SqlDialect
	End Function
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		' Metadata is read through the ANSI information schema at catalog level.
		Return New AnsiInformationSchemaMetaDataCachingProvider(Me.Clone, AnsiMetaDataObject.Level.Catalog)
	End Function
End Class
