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
