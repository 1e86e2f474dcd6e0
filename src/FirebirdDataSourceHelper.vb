''' <summary>
''' Static-only holder of the settings and factories shared by the server and embedded Firebird
''' sources, so both expose the same display name, native-only driver list, Firebird dialect, ADO
''' metadata provider and defaults. The private constructor prevents instances. AccessFactory builds
''' the native factory from the source's own ConnectionString.
''' </summary>
Public Class FirebirdDataSourceHelper
    Private Sub New()
        'static only
    End Sub
    Public Shared ReadOnly Property DefaultRole() As String
        Get
            Return Nothing
        End Get
    End Property

    Public Shared ReadOnly Property DefaultCharset() As String
        Get
            Return "UNICODE_FSS"
        End Get
    End Property

    ''' <summary>
    ''' Any type other than Native returns Nothing.
    ''' </summary>
    Public Shared Function AccessFactory(ByVal ds As DataSource, ByVal conType As String) As DataAccessFactory
        If conType = DataSource.DriverTypeNative Then
            Return New NativeFirebirdDataAccessFactory(ds, ds.ConnectionString(conType))
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function DataSourceTypeDisplayName() As String
        Return "Firebird"
    End Function

    Public Shared ReadOnly Property SupportedDrivers() As String()
        Get
            Return DataSource.DriverTypesNative
        End Get
    End Property

    Public Shared Function LanguageFactory() As SqlDialect
        Return New FirebirdSqlDialect()
    End Function

    Public Shared Function NewMetaDataCachingProvider(ByVal ds As DataSource) As DataSourceMetaDataCachingProvider
        Return New ADOMetaDataCachingProvider(DirectCast(ds.Clone, DataSource))
    End Function
End Class
