''' <summary>
''' Describes an Excel workbook file as a data source, with a file path, the workbook's file version
''' and whether the first row holds column names. ConnectionString always throws
''' CommunityEditionException. OLE DB is the only driver offered, metadata is read by an OLE DB
''' caching provider given a clone, and SQL uses the OleText dialect.
''' </summary>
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
	''' Pairs each file version number with a display name. There is no entry for 6, so 5 is
	''' followed directly by 7.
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
	Private _headerRow As Boolean = True
	Public Property HeaderRow() As Boolean
		Get
			Return Me._headerRow
		End Get
		Set(ByVal Value As Boolean)
			Me._headerRow = Value
		End Set
	End Property
	''' <summary>
	''' Turns HeaderRow into the HDR setting, which is YES unless changed because _headerRow starts
	''' True.
	''' </summary>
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
		' An Integer compared with Nothing is compared with 0, and the field starts at 0, so every
		' new source gets version 8, listed above as Excel 97.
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
