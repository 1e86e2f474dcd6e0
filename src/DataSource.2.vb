''' <summary>
''' Reads a folder of text files, so its path is a directory path, where Access and Excel use a
''' file path.
''' </summary>
Public Class TextDataSource
	Inherits FileSystemDataSource

	Public Sub New()
		MyBase.New()
		DataSourcePath = New DataSourceDirectoryPath
	End Sub
	''' <summary>
	''' Left unset this is False, so text files are read without a header row unless it is
	''' enabled.
	''' </summary>
	Private _headerRow As Boolean
	
	Public Property HeaderRow() As Boolean
		Get
			Return Me._headerRow
		End Get
		Set(ByVal Value As Boolean)
			Me._headerRow = Value
		End Set
	End Property
	''' <summary>
	''' HDR=YES makes the first row supply the column names. HDR=NO leaves it as data.
	''' </summary>
	Private Function hdrExtendedProperties() As String
		If HeaderRow Then
			Return "HDR=YES"
		Else
			Return "HDR=NO"
		End If
	End Function
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Text"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOleODBC
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New OleTextSqlDialect
	End Function
	Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
		Return New OLEDbMetaDataCachingProvider(Me.Clone())
	End Function
End Class
''' <summary>
''' Besides MySQL, this is the only source in this file with a native driver type.
''' </summary>
Public Class TeradataDataSource
	Inherits DataSource
	Implements IDatabase, ICatalog, ISchema, IUsername
	Implements IIntegratedSecurity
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

	Private _integratedSecurity As Boolean
	Public Property UseIntegratedSecurity() As Boolean Implements IIntegratedSecurity.UseIntegratedSecurity
		Get
			Return Me._integratedSecurity
		End Get
		Set(ByVal Value As Boolean)
			Me._integratedSecurity = Value
		End Set
	End Property

	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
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
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Teradata"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesNativeOleODBC
		End Get
	End Property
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
		Return DataSourceTypeDisplayName() & ": " & Database
	End Function
End Class
Public Class PostgreSQLDataSource
	Inherits DataSource
	Implements INetworkLocation, ICatalog, ISchema, IUsername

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
	''' A Nothing or empty path gives Nothing, so appending the clause adds no text. The leading
	''' semicolon lets it follow the previous key directly.
	''' </summary>
	Private Function SystemPathClause(ByVal driverType As String) As String
		If SystemPath = "" Then
			Return Nothing
		Else
			' The ODBC driver and the Jet OLE DB provider use different keys for the workgroup
			' file.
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
	''' <summary>
	''' Nothing when not exclusive, so the clause can be appended unconditionally.
	''' </summary>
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
Public Class ExcelDataSource
	Inherits FileSystemDataSource

	Public Structure ExcelVersion
		Public Sub New(ByVal version As Integer, ByVal desc As String)
			FileVersion = version
			Description = desc
		End Sub
		Public FileVersion As Integer
		Public Description As String
	End Structure
	''' <summary>
	''' Maps each FileVersion number to its display text. The numbers run from 2 to 12 with no
	''' 6.
	''' </summary>
	Public Shared KnownExcelVersions() As ExcelVersion = _
		{New ExcelVersion(2, "Excel 2.0"), _
		New ExcelVersion(3, "Excel 3.0"), _
		New ExcelVersion(4, "Excel 4.0"), _
		New ExcelVersion(5, "Excel 5.0"), _
		New ExcelVersion(7, "Excel 95 (Office 95)"), _
		New ExcelVersion(8, "Excel 97 (Office 97)"), _
		New ExcelVersion(9, "Excel 2000 (Office 2000)"), _
		New ExcelVersion(10, "Excel 2002 (Office XP)"), _
		New ExcelVersion(11, "Excel 2003 (Office 2003)"), _
		New ExcelVersion(12, "Excel 2007 (Office 2007)")}
	Private _sheetVersion As Integer
	Public Property SheetVersion() As Integer
		Get
			Return Me._sheetVersion
		End Get
		Set(ByVal Value As Integer)
			Me._sheetVersion = Value
		End Set
	End Property
	''' <summary>
	''' Excel sources take the first row as headers unless told otherwise, the opposite of
	''' TextDataSource.
	''' </summary>
	Private _headerRow As Boolean = True
	Public Property HeaderRow() As Boolean
		Get
			Return Me._headerRow
		End Get
		Set(ByVal Value As Boolean)
			Me._headerRow = Value
		End Set
	End Property
	Private Function hdrExtendedProperties() As String
		If HeaderRow Then
			Return "HDR=YES"
		Else
			Return "HDR=NO"
		End If
	End Function
	Public Sub New()
		MyBase.New()
		Me.DataSourcePath = New DataSourceFilePath
		' Comparing an Integer with Nothing tests for 0. A new instance always starts at 0, so
		' SheetVersion becomes 8, listed below as Excel 97.
		If Me.SheetVersion = Nothing Then
			Me.SheetVersion = 8
		End If
	End Sub
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Excel"
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOle
		End Get
	End Property
	Public Overrides Function LanguageFactory() As SqlDialect
		Return New OleTextSqlDialect
	End Function
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		Return New OLEDbMetaDataCachingProvider(Me.Clone())
	End Function

End Class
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
	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		Return New ADOMetaDataCachingProvider(Me.Clone())
	End Function
End Class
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
''' <summary>
''' Described only by a provider string that the user supplies. ProviderType selects OLE DB or
''' ODBC handling.
''' </summary>
Public Class GenericDataSource
	Inherits DataSource

	Public Sub New()
		MyBase.New()
		' Defaults to OLE DB, so the dialect and metadata reader resolve before a type is
		' chosen.
		ProviderType = DriverTypeOle
	End Sub

	Private _providerString As String
	Public Property ProviderString() As String
		Get
			Return _providerString
		End Get
		Set(ByVal Value As String)
			_providerString = Value
		End Set
	End Property

	Private _providerStringPasswordToken As String = "?"
	Public Property ProviderStringPasswordToken() As String
		Get
			Return _providerStringPasswordToken
		End Get
		Set(ByVal Value As String)
			_providerStringPasswordToken = Value
		End Set
	End Property
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesOleODBC
		End Get
	End Property

	Private _providerType As String
	Public Property ProviderType() As String
		Get
			Return _providerType
		End Get
		Set(ByVal Value As String)
			_providerType = Value
		End Set
	End Property
	''' <summary>
	''' Always reports ProviderType and discards values assigned to it, so the display name,
	''' dialect and metadata reader change only through ProviderType.
	''' </summary>
	Public Property DataSourceType() As String
		Get
			Return ProviderType
		End Get
		Set(ByVal Value As String)
		End Set
	End Property
	Public Overrides Function DataSourceTypeDisplayName() As String
		Return DataSourceType
	End Function

	''' <summary>
	''' Only the OLE DB and ODBC driver types are recognised. Any other ProviderType makes this
	''' and NewMetaDataCachingProvider throw ArgumentException.
	''' </summary>
	Public Overrides Function LanguageFactory() As SqlDialect
		Select Case DataSourceType
			Case DriverTypeOle, DriverTypeODBC
				Return New SqlDialect
			Case Else
				Throw New ArgumentException("Unknown data source type " & DataSourceType)
		End Select
	End Function

	Protected Overrides Function NewMetaDataCachingProvider() As replay.DataSourceMetaDataCachingProvider
		Select Case DataSourceType
			Case DriverTypeOle
				Return New OLEDbMetaDataCachingProvider(Me.Clone())
			Case DriverTypeODBC
				Return New ADOMetaDataCachingProvider(Me.Clone())
			Case Else
				Throw New ArgumentException("Unknown data source type " & DataSourceType)
		End Select
	End Function
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Throw New CommunityEditionException()
	End Function
	''' <summary>
	''' The parameterless overload follows the selected ProviderType rather than a fixed driver.
	''' </summary>
	Public Overrides Function AccessFactory() As DataAccessFactory
		Return AccessFactory(ProviderType)
	End Function
	Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of replay.RepositorySearchAttribute)) As System.Collections.Generic.List(Of replay.RepositorySearchAttribute)
		MyBase.AddSearchTerms(l)
		' The whole provider string is filed under the Catalog search key.
		SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Catalog, Me.ProviderString)
		SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Provider, Me.ProviderType)
		Return l
	End Function

	Public Overrides Function Equals(ByVal o As Object) As Boolean
		' A Nothing ProviderString, or a Nothing or empty token, makes String.Replace throw;
		' that is caught here and the two sources then count as unequal.
		Try
			Dim ds As GenericDataSource
			ds = TryCast(o, GenericDataSource)
			If ds IsNot Nothing Then
				' Each side strips its own password token and uppercases the rest, so with the
				' default "?" token "Provider=X;Pwd=?" and "PROVIDER=x;PWD=" both become
				' "PROVIDER=X;PWD=" and compare equal.
				Return ds.equalsProviderString = Me.equalsProviderString
			End If
		Catch ex As Exception
			'squelch
		End Try
		Return False
	End Function
	''' <summary>
	''' The token is removed wherever it appears, not only in the password value, so a "?"
	''' elsewhere in the string is also ignored for equality.
	''' </summary>
	Private Function equalsProviderString() As String
		Return Me.ProviderString.Replace(ProviderStringPasswordToken, Nothing).ToUpper
	End Function

	Public Overrides Function ToString() As String
		Return Me.ProviderType & ": " & Me.Description
	End Function
End Class

Public Class DataTableDataSource
	Inherits DataSource
	'Not to be confused with data source types bound by DataTable (i.e., CsvDataSource is a data source
	' ... type and also data table bound, where this is just a data source type)

	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal dt As DataTable)
		Me.New()
		Me.DataTable = dt
	End Sub
	Private _dt As DataTable
	Public Property DataTable() As DataTable
		Get
			Return _dt
		End Get
		Set(ByVal value As DataTable)
			_dt = value
		End Set
	End Property

	''' <summary>
	''' The rows are held in memory, so there is no connection string. This returns Nothing
	''' instead of throwing.
	''' </summary>
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		Return Nothing
	End Function

	Public Overrides Function DataSourceTypeDisplayName() As String
		Return "Data Table"
	End Function

	Public Overrides Function LanguageFactory() As SqlDialect
		Return New DataTableSqlDialect
	End Function
	Public Overrides ReadOnly Property SupportedDrivers() As String()
		Get
			Return DataSource.DriverTypesNative
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return Me.DataSourceTypeDisplayName
	End Function
	''' <summary>
	''' Metadata caching is not available for an in-memory table and always throws here.
	''' </summary>
	Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
		Throw New NotSupportedException
	End Function

End Class

''' <summary>
''' Every ConnectionString in this file throws this except DataTableDataSource's, so any step
''' that needs a connection string stops here.
''' </summary>
Public Class CommunityEditionException
	Inherits Exception

	Public Sub New()
		MyBase.New("Sorry, this action is not supported in the Community Edition!" & vbCrLf & _
			"Please contact customer support for other options.")
	End Sub
End Class
