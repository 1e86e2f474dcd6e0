''' <summary>
''' Describes a Microsoft Access database file as a data source, with its file path, an optional
''' system database, an exclusive-open flag and a password. ConnectionString always throws
''' CommunityEditionException, so no connection string is built here. Metadata comes from an OLE DB
''' caching provider given a clone of the source, SQL is written in the OleText dialect, and both
''' OLE DB and ODBC are offered as drivers.
''' </summary>
Public Class AccessDataSource
	Inherits FileSystemDataSource

	Public Sub New()
		MyBase.New()
		Me.DataSourcePath = New DataSourceFilePath
	End Sub

	Private _systemPath As String

	Public Property SystemPath() As String
		Get
			Return _systemPath
		End Get
		Set(ByVal Value As String)
			_systemPath = Value
		End Set
	End Property
	''' <summary>
	''' An empty or unset SystemPath gives Nothing, which adds nothing when concatenated. Otherwise
	''' ODBC gets ";SystemDB=" followed by the path, and any other driver gets the Jet OLEDB system
	''' database keyword instead.
	''' </summary>
	Private Function SystemPathClause(ByVal driverType As String) As String
		If SystemPath = "" Then
			Return Nothing
		Else
			If driverType = DriverTypeODBC Then
				Return ";SystemDB=" & Me.SystemPath
			Else
				Return ";Jet OLEDB:System Database=" & Me.SystemPath
			End If
		End If
	End Function

	Private _exclusive As Boolean

	Public Property Exclusive() As Boolean
		Get
			Return Me._exclusive
		End Get
		Set(ByVal Value As Boolean)
			Me._exclusive = Value
		End Set
	End Property
	Private Function ExclusiveClause() As String
		If Exclusive Then Return ";Exclusive=1"
		Return Nothing
	End Function

	Private _password As String

	Public Property Password() As String
		Get
			Return _password
		End Get
		Set(ByVal Value As String)
			_password = Value
		End Set
	End Property
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Access"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOleODBC
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New OleTextSqlDialect
	End Function
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		Return New OLEDbMetaDataCachingProvider(Me.Clone())
	End Function
End Class
