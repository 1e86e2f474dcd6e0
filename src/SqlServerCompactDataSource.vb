' Describes a SQL Server Compact database file that is reachable only through the native driver.
' AccessFactory returns a native factory for Native and Nothing for anything else. SQL text uses
' the SQL Server dialect, and metadata comes from a dedicated provider built on a clone. Path
' storage, equality and search terms are inherited from FileSystemDataSource.
Imports System.Data.OleDb
Public Class SqlServerCompactDataSource
    Inherits FileSystemDataSource
    Sub New()
        MyBase.New()
        Me.DataSourcePath = New DataSourceFilePath()
    End Sub
    Sub New(ByVal filename As String)
        MyBase.New()
        Me.DataSourcePath = New DataSourceFilePath(filename)
    End Sub

    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Throw New CommunityEditionException
    End Function
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return "Sql Server Compact"
    End Function
    Public Overrides Function LanguageFactory() As SqlDialect
        Return New SqlServerSqlDialect
    End Function
    ''' <summary>
    ''' Builds a new array on each call, unlike the shared lists in DataSource.
    ''' </summary>
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return New String() {DriverTypeNative}
        End Get
    End Property

    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        If conType = DriverTypeNative Then
            Return New NativeSqlServerCompactDataAccessFactory(Me, ConnectionString(conType))
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function ToString() As String
        Return DataSourceTypeDisplayName() & ": " & Me.DataSourcePath.Path
    End Function

    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return New SqlServerCompactMetaDataCachingProvider(DirectCast(Me.Clone, DataSource))
    End Function
End Class
