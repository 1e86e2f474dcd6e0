''' <summary>
''' Oracle specific DataSource information.
''' </summary>
Public Class OracleDataSource
    Inherits DataSource
    Implements IIntegratedSecurity, IUsername, ISchema, IDatabase
    Private _username As String
    Private _database As String
    ''' <summary>
    ''' Drives Equals and ToString: with integrated security on, the username is neither compared
    ''' nor shown.
    ''' </summary>
    Private _integratedSecurity As Boolean
    Sub New()
        MyBase.New()
    End Sub
#Region " IUsername implementation "
    ''' <summary>
    ''' One property backs both IUsername and ISchema, so the schema is always the username, and
    ''' Equals and the search terms see the same value twice.
    ''' </summary>
    Public Overloads Property Username() As String Implements IUsername.Username, ISchema.Schema
        Get
            Return _username
        End Get
        Set(ByVal Value As String)
            _username = Value
        End Set
    End Property
#End Region
    Public Overloads Property Database() As String Implements IDatabase.Database
        Get
            Return _database
        End Get
        Set(ByVal Value As String)
            _database = Value
        End Set
    End Property

#Region " IIntegratedSecurity "
    Public Overloads Property UseIntegratedSecurity() As Boolean Implements IIntegratedSecurity.UseIntegratedSecurity
        Get
            Return _integratedSecurity
        End Get
        Set(ByVal Value As Boolean)
            _integratedSecurity = Value
        End Set
    End Property
#End Region

#Region " DataSource required overrides "
    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Throw New CommunityEditionException
    End Function
    ''' <summary>
    ''' SupportedDrivers lists only Ole and ODBC, so probing and a validated ConnectionType reach
    ''' only the base-class cases; the Native case runs only when this is called directly with
    ''' Native.
    ''' </summary>
    Public Overrides Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Select Case conType
            Case DriverTypeNative
                Return New NativeOracleDataAccessFactory(Me, ConnectionString(conType))
            Case Else
                Return MyBase.AccessFactory(conType)
        End Select
    End Function
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return "Oracle"
    End Function
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return DriverTypesOleODBC
        End Get
    End Property
    Public Overrides Function LanguageFactory() As SqlDialect
        Return New OracleSqlDialect
    End Function
    Protected Overrides Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return New OracleMetaDataCachingProvider(DirectCast(Me.Clone, DataSource))
    End Function

#End Region

    ''' <summary>
    ''' Overrides the DataSource default of False.
    ''' </summary>
    Public Overrides Function HasImplicitSchemaOwnedObjects() As Boolean
        Return True
    End Function
End Class
