''' <summary>
''' Adds nothing to the schema-collection reader it inherits; all behaviour comes from there.
''' </summary>
Public Class SqlServerMetaDataCachingProvider
    Inherits ADOMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

End Class
