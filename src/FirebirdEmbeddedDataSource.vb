' Describes an embedded Firebird database opened from a file path and reuses
' FirebirdDataSourceHelper for drivers, dialect and metadata. Its connection string sets the user
' and password itself instead of calling GetPassword, so it never prompts and never touches the
' shared password cache. Equality, search terms and the path storage come from
' FileSystemDataSource.
Imports System.Data.OleDb
''' <summary>
''' Firebird embedded specific DataSource information.
''' </summary>
Public Class FirebirdEmbeddedDataSource
    Inherits FileSystemDataSource

    ''' <summary>
    ''' Both constructors install a DataSourceFilePath, so the inherited path members have an object
    ''' to read.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.DataSourcePath = New DataSourceFilePath()
    End Sub
    Public Sub New(ByVal filename As String)
        MyBase.New()
        Me.DataSourcePath = New DataSourceFilePath(filename)
    End Sub
    Public Role As String = FirebirdDataSourceHelper.DefaultRole
    Public Charset As String = FirebirdDataSourceHelper.DefaultCharset
    ''' <summary>
    ''' Not serialized, so it stays False on a loaded source until it is set.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public AllowConnectionPooling As Boolean = False
    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Dim csb As New FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder
        csb.ServerType = FirebirdSql.Data.FirebirdClient.FbServerType.Embedded
        csb.Database = Me.DataSourcePath.Path
        csb.Charset = Charset
        csb.Dialect = 3
        csb.Role = Role
        csb.Pooling = AllowConnectionPooling
        csb.UserID = "SYSDBA"
        csb.Password = ""
        ' On Unix, the builder is pointed at a named client library file instead of its default.
        If Environment.OSVersion.Platform = PlatformID.Unix Then csb.ClientLibrary = "libfbclient.so.2"

        Return csb.ConnectionString
    End Function
#Region " ToString overrides "

    ''' <summary>
    ''' Uses a fixed label instead of DataSourceTypeDisplayName, which would read Firebird.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Firebird Embedded: " & Me.DataSourcePath.Path
    End Function
#End Region
#Region " DataSource required overrides "
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return FirebirdDataSourceHelper.DataSourceTypeDisplayName()
    End Function
    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Return FirebirdDataSourceHelper.AccessFactory(Me, conType)
    End Function
    Public Overrides Function LanguageFactory() As SqlDialect
        Return FirebirdDataSourceHelper.LanguageFactory()
    End Function
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return FirebirdDataSourceHelper.SupportedDrivers
        End Get
    End Property
    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return FirebirdDataSourceHelper.NewMetaDataCachingProvider(Me)
    End Function
#End Region

End Class
