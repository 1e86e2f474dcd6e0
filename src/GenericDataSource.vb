''' <summary>
''' Wraps a user-supplied provider string as a data source whose driver is chosen by ProviderType,
''' OLE DB unless changed. DataSourceType and the display name both read ProviderType, which also
''' picks the SQL dialect, the metadata provider and the access factory. Any type other than OLE DB
''' or ODBC makes LanguageFactory and NewMetaDataCachingProvider throw ArgumentException, and
''' ConnectionString always throws CommunityEditionException. Two sources are equal when their
''' provider strings match once the password token is removed and case is ignored.
''' </summary>
Public Class GenericDataSource
	Inherits DataSource

	Public Sub New()
		MyBase.New()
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

	''' <summary>
	''' Marks where the password sits in ProviderString. equalsProviderString removes every
	''' occurrence of it before comparing.
	''' </summary>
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

	Public Overrides Function LanguageFactory() As SqlDialect
		Select Case DataSourceType
			Case DriverTypeOle, DriverTypeODBC
				Return New SqlDialect
			Case Else
				Throw New ArgumentException("Unknown data source type " & DataSourceType)
		End Select
	End Function

	''' <summary>
	''' OLE DB metadata goes through the OLE DB provider and ODBC through the ADO one, each handed a
	''' clone of this source.
	''' </summary>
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
	Public Overrides Function AccessFactory() As DataAccessFactory
		Return AccessFactory(ProviderType)
	End Function
	Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of replay.RepositorySearchAttribute)) As System.Collections.Generic.List(Of replay.RepositorySearchAttribute)
		MyBase.AddSearchTerms(l)
		SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Catalog, Me.ProviderString)
		SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Provider, Me.ProviderType)
		Return l
	End Function

	''' <summary>
	''' A ProviderString of Nothing throws inside the Try and ends as False, and so does any object
	''' that is not a GenericDataSource. Example: "Pwd=?;Data Source=A" and "pwd=;data source=a"
	''' both reduce to "PWD=;DATA SOURCE=A", so they are equal.
	''' </summary>
	Public Overrides Function Equals(ByVal o As Object) As Boolean
		Try
			Dim ds As GenericDataSource
			ds = TryCast(o, GenericDataSource)
			If ds IsNot Nothing Then
				Return ds.equalsProviderString = Me.equalsProviderString
			End If
		Catch ex As Exception
			'squelch
		End Try
		Return False
	End Function
	Private Function equalsProviderString() As String
		Return Me.ProviderString.Replace(ProviderStringPasswordToken, Nothing).ToUpper
	End Function

	Public Overrides Function ToString() As String
		Return Me.ProviderType & ": " & Me.Description
	End Function
End Class
