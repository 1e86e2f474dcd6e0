''' <summary>
''' Uses the inherited information-schema metadata reader, giving its base constructor the Object
''' level.
''' </summary>
Public Class SqlServerCompactMetaDataCachingProvider
    Inherits AnsiInformationSchemaMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds, AnsiMetaDataObject.Level.Object)
    End Sub

End Class
