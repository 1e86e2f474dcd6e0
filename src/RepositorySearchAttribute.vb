
''' <summary>
''' Holds one key/value pair used for searching repository objects. The setters normalise input:
''' Nothing or whitespace-only text becomes Nothing, and anything else is kept untrimmed but cut to
''' its first 1024 characters. The search forms are trimmed, upper-cased and cut to 64 characters by
''' StringHelper.SubString, so "  Owner " is stored as given but searches as "OWNER". Equals and
''' CompareTo both work on these search forms, key first and then value. As a result, pairs that
''' differ only in case, surrounding spaces or text after 64 characters count as equal and sort
''' together.
''' </summary>
Public Class RepositorySearchAttribute
    Implements IComparable(Of RepositorySearchAttribute)

    Private _keyTerm As String
    Private _valueTerm As String

    Public Sub New(ByVal keyTerm As String, ByVal valueTerm As String)
        Me.KeyTerm = keyTerm
        Me.ValueTerm = valueTerm
    End Sub

    Public Property KeyTerm() As String
        Get
            Return _keyTerm
        End Get
        Set(ByVal value As String)
            _keyTerm = normaliseTerm(value, 1024)
        End Set
    End Property

    Public Property ValueTerm() As String
        Get
            Return _valueTerm
        End Get
        Set(ByVal value As String)
            _valueTerm = normaliseTerm(value, 1024)
        End Set
    End Property

    Public ReadOnly Property KeySearchTerm() As String
        Get
            Return RepositorySearchAttribute.SearchTerm(KeyTerm)
        End Get
    End Property

    Public ReadOnly Property ValueSearchTerm() As String
        Get
            Return RepositorySearchAttribute.SearchTerm(ValueTerm)
        End Get
    End Property

    Public Shared Function SearchTerm(ByVal s As String) As String
        Return StringHelper.SubString(s.Trim.ToUpper, 64)
    End Function

    Private Function normaliseTerm(ByVal s As String, ByVal len As Integer) As String
        If Not s Is Nothing AndAlso Not s.Trim = "" Then Return trimTerm(s, len)
        Return Nothing
    End Function

    Private Function trimTerm(ByVal s As String, ByVal len As Integer) As String
        If s.Length <= len Then Return s
        Return s.Substring(0, len)
    End Function

    Public Function Equals(ByVal o As RepositorySearchAttribute) As Boolean
        If o Is Nothing Then Return False
        If StringHelper.Compare(o.KeySearchTerm, Me.KeySearchTerm) <> 0 Then Return False
        If StringHelper.Compare(o.ValueSearchTerm, Me.ValueSearchTerm) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' RepositorySearchAttributes are ordered primarily by KeyTerm and subordinately by ValueTerm.
    ''' 
    ''' Equality in ordering occurs when so described in the Equals method.
    ''' </summary>
    Public Function CompareTo(ByVal other As RepositorySearchAttribute) As Integer Implements System.IComparable(Of RepositorySearchAttribute).CompareTo
        Dim i As Integer = StringHelper.Compare(Me.KeySearchTerm, other.KeySearchTerm)
        If i = 0 Then
            Return StringHelper.Compare(Me.ValueSearchTerm, other.ValueSearchTerm)
        End If
        Return i
    End Function


End Class
