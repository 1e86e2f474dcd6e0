''' <summary>
''' Abstract description of a stored database connection that can turn itself into a
''' DataAccessFactory and that shares caches across the whole process. AccessFactory() picks a
''' driver type, either ConnectionType or the first entry of SupportedDrivers that
''' PlatformDriverManager knows, and AccessFactory(type) builds the factory from the subclass's
''' ConnectionString(type). Subclasses that need a password call GetPassword, which reads the shared
''' password cache, otherwise asks the shared PasswordProvider, and then stores the answer. Both the
''' password cache and the metadata-provider cache match entries with Equals, which compares only
''' the values exposed through the optional interfaces, so separate but equal objects share one
''' password and one provider.
''' </summary>
Public MustInherit Class DataSource
    Inherits MutableRepositoryObject

    ''' <summary>
    ''' Identifies a generic ODBC type of data source. These are identified by the data source administrator in the user's environment
    ''' with an alias which is supplied as the Data Source in the connection parameters
    ''' </summary>
    Public Const DriverTypeODBC As String = "ODBC"

    ''' <summary>
    ''' Identifies an OleDb type of data source.
    ''' </summary>
    Public Const DriverTypeOle As String = "Ole"

    ''' <summary>
    ''' Identifies a native driver of database
    ''' </summary>
    Public Const DriverTypeNative As String = "Native"

    ''' <summary>
    ''' Types of connections these sources are likely to support. Native generally means the drivers that come with the SDK
    ''' from oracle, mysql, sql server, etc. OleDB are the microsoft sponsored providers which also come with windows.
    ''' ODBC can be used for generic ODBC sources.
    ''' </summary>
    Protected Shared DriverTypesNativeOleODBC() As String = New String() {DriverTypeNative, DriverTypeOle, DriverTypeODBC}
    ''' <summary>
    ''' For subclasses without a native driver, such as OracleDataSource and SybaseDataSource.
    ''' </summary>
    Protected Shared DriverTypesOleODBC() As String = New String() {DriverTypeOle, DriverTypeODBC}

    ''' <summary>
    ''' Single-driver lists that other classes can return from SupportedDrivers;
    ''' FirebirdDataSourceHelper returns DriverTypesNative.
    ''' </summary>
    Public Shared DriverTypesNative() As String = New String() {DriverTypeNative}
    Public Shared DriverTypesOle() As String = New String() {DriverTypeOle}
    Public Shared DriverTypesODBC() As String = New String() {DriverTypeODBC}

    Public MustOverride ReadOnly Property SupportedDrivers() As String()
    Public MustOverride Function ConnectionString(ByVal connectionType As String) As String
    Public MustOverride Function DataSourceTypeDisplayName() As String
    ''' <summary>
    ''' Empty or Nothing means no fixed driver, which makes AccessFactory() probe SupportedDrivers
    ''' instead.
    ''' </summary>
    Private _connectionType As String
    Public Property ConnectionType() As String
        Get
            Return _connectionType
        End Get
        Set(ByVal Value As String)
            ' Empty and Nothing pass without a check, because VB string comparison treats Nothing
            ' as equal to an empty string; any other value must appear in SupportedDrivers. For
            ' example, setting Native on an OracleDataSource, whose list is Ole and ODBC, throws
            ' ArgumentException.
            If Value <> "" AndAlso Array.IndexOf(SupportedDrivers, Value) < 0 Then
                Throw New ArgumentException("Connection type" & Value & " not supported")
            End If
            _connectionType = Value
        End Set
    End Property
    Public MustOverride Function LanguageFactory() As SqlDialect
    ''' <summary>
    ''' Without a fixed type, tries the supported drivers in order and uses the first one that
    ''' PlatformDriverManager reports a driver name for, so a SQL Server source tries Native, then
    ''' Ole, then ODBC. It returns Nothing if no type has a name. With a fixed type, no lookup is
    ''' made.
    ''' </summary>
    Public Overridable Function AccessFactory() As DataAccessFactory
        If String.IsNullOrEmpty(Me.ConnectionType) Then
            For Each type As String In SupportedDrivers
                If PlatformDriverManager.PlatformDriverName(Me, type) IsNot Nothing Then
                    Return AccessFactory(type)
                End If
            Next
        Else
            Return AccessFactory(Me.ConnectionType)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The base handling covers Ole and ODBC only, and Native or unknown types yield Nothing.
    ''' Subclasses with a native driver therefore handle Native first and delegate the rest here.
    ''' </summary>
    Public Overridable Function AccessFactory(ByVal conType As String) As DataAccessFactory
        Select Case conType
            Case DriverTypeOle
                Return New OleDbDataAccessFactory(Me, ConnectionString(conType))
            Case DriverTypeODBC
                Return New ODBCDataAccessFactory(Me, ConnectionString(conType))
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the provider part of an Ole or ODBC connection string and falls back to defaultValue
    ''' when PlatformDriverManager gives an empty or Nothing name. With driver name X the result is
    ''' Provider=X; for Ole and Driver={X}; for ODBC; any other type returns Nothing.
    ''' </summary>
    Protected Function PlatformProviderClause(ByVal defaultValue As String, ByVal driverType As String) As String
        Dim driverName As String = PlatformDriverManager.PlatformDriverName(Me, driverType)
        If driverName = "" Then driverName = defaultValue

        Select Case driverType
            Case DriverTypeOle
                Return "Provider=" & driverName & ";"
            Case DriverTypeODBC
                Return "Driver={" & driverName & "};"
            Case Else
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Shared by all instances, it holds one provider per group of equal data sources; entries are
    ''' only added here, never removed.
    ''' </summary>
    Private Shared _metaDataCache As New List(Of DataSourceMetaDataCachingProvider)
    ''' <summary>
    ''' Scans the list, comparing this source with each provider's DataSource through Equals. On a
    ''' miss, the overridable factory builds a provider, which is appended and returned.
    ''' </summary>
    Public Function MetaData() As DataSourceMetaDataCachingProvider
        For Each m_cache As DataSourceMetaDataCachingProvider In _metaDataCache
            If Me.Equals(m_cache.DataSource) Then
                Return m_cache
            End If
        Next

        Dim newCache As DataSourceMetaDataCachingProvider = NewMetaDataCachingProvider()
        _metaDataCache.Add(newCache)
        Return newCache
    End Function
    ''' <summary>
    ''' The default provider reads the ANSI information schema; SybaseDataSource keeps this default.
    ''' </summary>
    Protected Overridable Function NewMetaDataCachingProvider() As DataSourceMetaDataCachingProvider
        Return New AnsiInformationSchemaMetaDataCachingProvider(DirectCast(Me.Clone, DataSource))
    End Function

    ''' <summary>
    ''' False by default; OracleDataSource returns True.
    ''' </summary>
    Public Overridable Function HasImplicitSchemaOwnedObjects() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The arguments are column values passed as Objects. DBNull maps to -1, so the later &gt; 0
    ''' tests treat it as absent, and zero counts as absent too. Precision takes priority over
    ''' character length, and scale is written only alongside a positive precision. Examples:
    ''' DECIMAL, 10, 2 gives DECIMAL(10,2); DECIMAL, 10, 0 gives DECIMAL(10); VARCHAR, DBNull,
    ''' DBNull, 50 gives VARCHAR(50); INTEGER with all DBNull gives INTEGER.
    ''' </summary>
    Public Function NativeTypeNameDescFromRow(ByVal nativeType, ByVal nativePrecision, ByVal nativeScale, ByVal nativeCharLength) As String
        Dim precision As Integer
        If nativePrecision Is System.DBNull.Value Then precision = -1 Else precision = CType(nativePrecision, Integer)
        Dim scale As Integer
        If nativeScale Is System.DBNull.Value Then scale = -1 Else scale = CType(nativeScale, Integer)
        Dim length As Integer
        If nativeCharLength Is System.DBNull.Value Then length = -1 Else length = CType(nativeCharLength, Integer)

        If precision > 0 Then
            If scale > 0 Then
                Return CStr(nativeType) & "(" & precision.ToString & "," & scale.ToString & ")"
            Else
                Return CStr(nativeType) & "(" & precision.ToString & ")"
            End If
        ElseIf length > 0 Then
            Return CStr(nativeType) & "(" & length.ToString & ")"
        Else
            Return CStr(nativeType)
        End If
    End Function

    ''' <summary>
    ''' Adds the base class's terms first and then this class's; the same list is changed in place
    ''' and returned.
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        MyBase.AddSearchTerms(l)
        Return addMyTerms(l)
    End Function
    ''' <summary>
    ''' The vendor term is always added, and the others only for interfaces the runtime type
    ''' implements. OracleDataSource maps Username and Schema to one property, so its username is
    ''' added under both keys.
    ''' </summary>
    Private Function addMyTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Vendor, DataSourceTypeDisplayName)
        If TypeOf Me Is IUsername Then
            SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Username, (DirectCast(Me, IUsername)).Username)
        End If
        If TypeOf Me Is IDatabase Then
            SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Database, (DirectCast(Me, IDatabase)).Database)
        End If
        If TypeOf Me Is ICatalog Then
            SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Catalog, (DirectCast(Me, ICatalog)).Catalog)
        End If
        If TypeOf Me Is ISchema Then
            SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Schema, (DirectCast(Me, ISchema)).Schema)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Adds only this class's terms and skips MutableRepositoryObject's AddSearchTerms;
    ''' FileSystemDataSource extends this with the path.
    ''' </summary>
    Public Overridable Function AddSecondarySearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        Return addMyTerms(l)
    End Function

    ''' <summary>
    ''' Returns a new list of the data sources that have a cached password, not the passwords
    ''' themselves; XmlIgnore keeps it out of XML serialization.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Shared ReadOnly Property PasswordCache() As ArrayList
        Get
            Return New ArrayList(_passwordCache.Keys)
        End Get
    End Property
    Public Shared Sub ClearPasswordCache()
        _passwordCache.Clear()
    End Sub
    ''' <summary>
    ''' Collects the matching keys first and removes them afterwards, because removing from the
    ''' dictionary while enumerating its Keys would make the enumerator throw. Every key equal to ds
    ''' is removed.
    ''' </summary>
    Public Shared Sub RemovePassword(ByVal ds As DataSource)
        Dim l As New List(Of DataSource)
        For Each s As DataSource In _passwordCache.Keys
            If s.Equals(ds) Then
                l.Add(s)
            End If
        Next
        For Each elm As DataSource In l
            _passwordCache.Remove(elm)
        Next
    End Sub
    ''' <summary>
    ''' Replaces the value of the first key equal to ds and exits at once, so the loop never
    ''' advances after the dictionary has changed. Without a match, ds itself becomes the key.
    ''' </summary>
    Public Shared Sub SetPassword(ByVal ds As DataSource, ByVal password As String)
        For Each s As DataSource In _passwordCache.Keys
            If s.Equals(ds) Then
                _passwordCache.Item(s) = password
                Exit Sub
            End If
        Next
        _passwordCache.Add(ds, password)
    End Sub
    ''' <summary>
    ''' Lookups scan the keys with Equals instead of using the dictionary's hash lookup.
    ''' </summary>
    Private Shared _passwordCache As New Generic.Dictionary(Of DataSource, String)

    Protected Function GetPassword() As String
        Return GetPassword(Me)
    End Function

    ''' <summary>
    ''' Returns the cached password of the first equal key. On a miss, PasswordProvider is asked
    ''' with the source's ToString text as both arguments, so it must be set beforehand, and the
    ''' answer is then cached for every equal source. Exceptions from the provider reach the caller.
    ''' </summary>
    Protected Shared Function GetPassword(ByVal ds As DataSource) As String
        For Each s As DataSource In _passwordCache.Keys
            If s.Equals(ds) Then
                Return CType(_passwordCache.Item(s), String)
            End If
        Next

        Try
            Dim password As String = _
                PasswordProvider.RequestPassword(ds.ToString, ds.ToString)
            DataSource.SetPassword(ds, password)
            Return password
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Drops the password cached for this source or an equal one, so the next GetPassword prompts
    ''' again. Any error from the removal is ignored.
    ''' </summary>
    Public Sub AccessFactoryConnectionFailed(ByVal sender As Object)
        Try
            RemovePassword(Me)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Process-wide, shared by every data source, and excluded from XML serialization.
    ''' </summary>
    Private Shared _passwordProvider As IPasswordProvider
    <Xml.Serialization.XmlIgnore()> _
    Public Shared Property PasswordProvider() As IPasswordProvider
        Get
            Return _passwordProvider
        End Get
        Set(ByVal Value As IPasswordProvider)
            _passwordProvider = Value
        End Set
    End Property

    ''' <summary>
    ''' Goes through AccessFactory(), so driver probing applies. Any failure, including no factory
    ''' being found, is logged, shown in an error box and reported as False; success shows an
    ''' information box.
    ''' </summary>
    Public Function GUITestConnection() As Boolean
        Try
            Dim cf As DataAccessFactory = Me.AccessFactory()
            cf.VerifyConnection()
            MsgBox("Connnection successful.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Connection established")
            Return True
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error, unable to connect")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The exact runtime type must match, so the DirectCasts of o to the same interfaces cannot
    ''' fail. Password, connection type, role and charset are not compared; the port is, as part of
    ''' the NetworkAddress.
    ''' </summary>
    Public Overrides Function Equals(ByVal o As Object) As Boolean
        If o Is Nothing Then Return False
        ' Requires the exact same runtime type, so a subclass instance never equals a base-class
        ' one and the casts of o below match the interfaces Me implements.
        If o.GetType IsNot Me.GetType Then Return False

        ' Schema, catalog and database are compared in turn, each only when Me implements that
        ' interface, and the first mismatch returns False.
        If TypeOf Me Is ISchema AndAlso _
            Not StringHelper.Compare(DirectCast(Me, ISchema).Schema, DirectCast(o, ISchema).Schema) = 0 Then
            Return False
        ElseIf TypeOf Me Is ICatalog AndAlso _
            Not StringHelper.Compare(DirectCast(Me, ICatalog).Catalog, DirectCast(o, ICatalog).Catalog) = 0 Then
            Return False
        ElseIf TypeOf Me Is IDatabase AndAlso _
            Not StringHelper.Compare(DirectCast(Me, IDatabase).Database, DirectCast(o, IDatabase).Database) = 0 Then
            Return False
        End If

        If TypeOf Me Is INetworkLocation AndAlso _
            Not DirectCast(Me, INetworkLocation).NetworkLocation.Equals(DirectCast(o, INetworkLocation).NetworkLocation) Then
            Return False
        End If

        ' Usernames matter only when integrated security is off on both sides, so two SQL Server
        ' sources that both use integrated security, with usernames app1 and app2, are equal. A
        ' mismatch of the flag itself returns False.
        If TypeOf Me Is IIntegratedSecurity Then
            If Not DirectCast(Me, IIntegratedSecurity).UseIntegratedSecurity = DirectCast(o, IIntegratedSecurity).UseIntegratedSecurity Then
                Return False
            ElseIf Not DirectCast(Me, IIntegratedSecurity).UseIntegratedSecurity Then
                If TypeOf Me Is IUsername AndAlso _
                    Not StringHelper.Compare(DirectCast(Me, IUsername).Username, DirectCast(o, IUsername).Username) = 0 Then
                    Return False
                End If
            End If
        ElseIf TypeOf Me Is IUsername AndAlso _
            Not StringHelper.Compare(DirectCast(Me, IUsername).Username, DirectCast(o, IUsername).Username) = 0 Then
            Return False
        End If

        Return True
    End Function
    Public Overrides Function ToString() As String
        Return BestGuessToString()
    End Function

    ''' <summary>
    ''' Collects address, database, schema and catalog, in that order and only for implemented
    ''' interfaces, and joins them with dots through StringHelper.ProperJoinIgnoreEmpty. Integrated
    ''' security takes precedence over the username, and an empty username adds nothing. A SQL
    ''' Server source at (local) with catalog Sales and user app passes (local) and Sales to the
    ''' join and ends with " as app".
    ''' </summary>
    Protected Overridable Function BestGuessToString() As String
        Dim out As New Text.StringBuilder
        out.Append(DataSourceTypeDisplayName)
        out.Append(": ")
        Dim gen As New List(Of String)
        If TypeOf Me Is INetworkLocation Then
            gen.Add(DirectCast(Me, INetworkLocation).NetworkLocation.Address)
        End If
        If TypeOf Me Is IDatabase Then
            gen.Add(DirectCast(Me, IDatabase).Database)
        End If
        If TypeOf Me Is ISchema Then
            gen.Add(DirectCast(Me, ISchema).Schema)
        End If
        If TypeOf Me Is ICatalog Then
            gen.Add(DirectCast(Me, ICatalog).Catalog)
        End If
        out.Append(StringHelper.ProperJoinIgnoreEmpty(gen.ToArray, "."c))
        If TypeOf Me Is IIntegratedSecurity AndAlso DirectCast(Me, IIntegratedSecurity).UseIntegratedSecurity Then
            out.Append(" using integrated security")
        ElseIf TypeOf Me Is IUsername Then
            Dim uname As String = DirectCast(Me, IUsername).Username
            If uname <> "" Then
                out.Append(" as ")
                out.Append(DirectCast(Me, IUsername).Username)
            End If
        End If

        Return out.ToString
    End Function
End Class
