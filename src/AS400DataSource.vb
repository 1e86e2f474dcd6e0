''' <summary>
''' Describes an AS400 source by three plain settings, Database, Catalog and Username, each
''' published through its capability interface. Building a connection string always throws
''' CommunityEditionException, so nothing can connect through this class. The remaining overrides
''' name the kind, return the shared DriverTypesOleODBC list and supply the generic SqlDialect.
''' </summary>
Public Class AS400DataSource
	Inherits DataSource
	Implements ICatalog, IUsername, IDatabase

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
		' Every connectionType gets the exception.
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "AS400"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOleODBC
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New SqlDialect
	End Function
	''' <summary>
	''' With no Database set this gives "AS400: ".
	''' </summary>
	Public Overrides Function toString() As String
		' The text form takes only the display name and Database; Catalog and Username are left
		' out.
		Return DataSourceTypeDisplayName() & ": " & Database
	End Function
End Class
