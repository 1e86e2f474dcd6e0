' Describes a Sybase server by network address, catalog and username, with a default port of 5000.
' It supports only Ole and ODBC and has no AccessFactory override, so DataSource.AccessFactory
' builds its Ole or ODBC factory from ConnectionString. It uses the generic SqlDialect and keeps
' the base class's ANSI information-schema metadata provider.
Imports System.Data.OleDb
''' <summary>
''' Description of SybaseDataSource.
''' </summary>
Public Class SybaseDataSource
    Inherits DataSource
    Implements INetworkLocation, ICatalog, IUsername
    Private _na As New NetworkAddress
    Private _catalog As String
    Private _username As String
    ''' <summary>
    ''' Only the port gets a default; the address stays unset.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Set some default values for common situations
        Me.NetworkLocation.Port = "5000"
    End Sub
#Region " INetworkLocation implementation "
    Public Overloads Property NetworkLocation() As NetworkAddress Implements INetworkLocation.NetworkLocation
        Get
            Return _na
        End Get
        Set(ByVal Value As NetworkAddress)
            _na = Value
        End Set
    End Property
#End Region
#Region " ICatalog implementation "
    Public Overloads Property Catalog() As String Implements ICatalog.Catalog
        Get
            Return _catalog
        End Get
        Set(ByVal Value As String)
            _catalog = Value
        End Set
    End Property
#End Region
#Region " IUsername implementation "
    Public Overloads Property Username() As String Implements IUsername.Username
        Get
            Return _username
        End Get
        Set(ByVal Value As String)
            _username = Value
        End Set
    End Property
#End Region

#Region " DataSource "

    Public Overrides Function ConnectionString(ByVal connectionType As String) As String
        Throw New CommunityEditionException
    End Function
    Public Overrides Function DataSourceTypeDisplayName() As String
        Return "Sybase"
    End Function
    ''' <summary>
    ''' Because Native is not in this list, the ConnectionType setter rejects Native for Sybase
    ''' sources.
    ''' </summary>
    Public Overrides ReadOnly Property SupportedDrivers() As String()
        Get
            Return DriverTypesOleODBC
        End Get
    End Property
    Public Overrides Function LanguageFactory() As SqlDialect
        Return New SqlDialect
    End Function

#End Region

End Class
