''' <summary>
''' A text-file data source rooted at a directory, queried through the OLE DB and ODBC driver types
''' with an OLE text SQL dialect and OLE DB metadata caching; asking it for a connection string
''' throws CommunityEditionException.
''' </summary>
Public Class TextDataSource
	Inherits FileSystemDataSource

	Public Sub New()
		MyBase.New()
		' The source's path names a folder rather than a single file.
		DataSourcePath = New DataSourceDirectoryPath
	End Sub
	Private _headerRow As Boolean
	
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
	Public Overrides Function ConnectionString(ByVal connectionType As String) As String
		' This throws for every connection type, whatever the HeaderRow setting.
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
		' The caching provider is given the result of Me.Clone() rather than this instance.
		Return New OLEDbMetaDataCachingProvider(Me.Clone())
	End Function
End Class
