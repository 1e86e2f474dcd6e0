''' <summary>
''' Small value holders used by the data sources. NetworkAddress pairs a host with a port string and
''' defines equality and display for them, while DataSourcePath and its File and Directory
''' subclasses wrap a path string for file-based sources. Equality here feeds DataSource.Equals and
''' FileSystemDataSource.Equals, and through them the shared password and metadata caches.
''' </summary>
Public Class NetworkAddress
    Private _networkAddress As String
    Private _networkPort As String
    Property Address() As String
        Get
            Return _networkAddress
        End Get
        Set(ByVal Value As String)
            _networkAddress = Value
        End Set
    End Property
    Property Port() As String
        Get
            Return _networkPort
        End Get
        Set(ByVal Value As String)
            _networkPort = Value
        End Set
    End Property
    ''' <summary>
    ''' Address and port both compare case-insensitively, so host names that differ only in case are
    ''' equal. Anything that is not a NetworkAddress, including Nothing, is unequal.
    ''' </summary>
    Public Overrides Function Equals(ByVal o As Object) As Boolean
        Dim na As NetworkAddress = TryCast(o, NetworkAddress)

        If na Is Nothing Then Return False
        If Not StringHelper.CaseInsensitiveCompare(Me.Address, na.Address) = 0 Then Return False
        If Not StringHelper.CaseInsensitiveCompare(Me.Port, na.Port) = 0 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' The address is trimmed and replaced by ? when blank, and the port is appended trimmed.
    ''' Address " db1 " with port 1433 gives db1:1433, and a blank address with no port gives ?:.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim out As New Text.StringBuilder

        If Not Address = "" AndAlso Not Address.Trim = "" Then
            out.Append(Address.Trim)
        Else
            out.Append("?")
        End If
        out.Append(":")

        If Not Port = "" Then
            out.Append(Port.Trim)
        End If

        Return out.ToString
    End Function
End Class
Public MustInherit Class DataSourcePath
    Public Path As String
    Public MustOverride ReadOnly Property PathTypeDesciption() As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal path As String)
        Me.Path = path
    End Sub
    ''' <summary>
    ''' An overload, not an override: it needs the same path class and a Path equal under the =
    ''' operator.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As DataSourcePath) As Boolean
        If Me.GetType IsNot o.GetType OrElse _
            Not Me.Path = o.Path Then
            Return False
        End If

        Return True
    End Function
End Class
Public Class DataSourceFilePath
    Inherits DataSourcePath
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal path As String)
        MyBase.New(path)
    End Sub

    Public Overrides ReadOnly Property PathTypeDesciption() As String
        Get
            Return "File"
        End Get
    End Property
End Class
Public Class DataSourceDirectoryPath
    Inherits DataSourcePath
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal path As String)
        MyBase.New(path)
    End Sub

    Public Overrides ReadOnly Property PathTypeDesciption() As String
        Get
            Return "Directory"
        End Get
    End Property
End Class
