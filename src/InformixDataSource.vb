''' <summary>
''' Describes an Informix database by username and database name, both kept as plain strings. It
''' offers the DriverTypesOleODBC driver list and a generic SqlDialect, but ConnectionString throws
''' CommunityEditionException whatever connection type is asked for.
''' </summary>
Public Class InformixDataSource
	Inherits DataSource
	Implements IUsername, IDatabase

	Private _username As String
	Public Property Username() As String Implements replay.IUsername.Username
		Get
			Return _username
		End Get
		Set(ByVal Value As String)
			_username = Value
		End Set
	End Property

	Private _database As String

	Public Property Database() As String Implements IDatabase.Database
		Get
			Return _database
		End Get
		Set(ByVal Value As String)
			_database = Value
		End Set
	End Property
	''' <summary>
	''' Every connection type ends here in the exception, so no connection string is built from
	''' Username or Database.
	''' </summary>
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Informix"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOleODBC
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New SqlDialect
	End Function
End Class
