''' <summary>
''' Relies entirely on the inherited information-schema reader, calling its single-argument
''' constructor.
''' </summary>
Public Class TeradataMetaDataCachingProvider
    Inherits AnsiInformationSchemaMetaDataCachingProvider

    Public Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub


End Class
