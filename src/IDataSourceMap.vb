''' <summary>
''' Interface exposing a data source map's list of DataSourceMapSource entries.
''' </summary>
Public Interface IDataSourceMap
    ReadOnly Property Sources() As List(Of DataSourceMapSource)
End Interface
