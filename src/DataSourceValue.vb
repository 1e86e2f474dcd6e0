Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' Wraps one value for remote-call serialization. Only SerializedProperty is written to XML,
''' and Object is ignored.
''' </summary>
Public Class DataSourceValue

    Private _object As Object

    Private Shared _utf8 As UTF8Encoding = New UTF8Encoding

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As Object)
        [Object] = value
    End Sub

    <XmlIgnore()> _
      Public Property [Object]() As Object
        Get
            Return _object
        End Get
        Set(ByVal Value As Object)
            _object = Value
        End Set
    End Property

    Public Property SerializedProperty() As Object
        Get

            ' A round trip looks like this: "abc" becomes "YWJj" on the wire and "abc" again
            ' on the other side. UTF-8 keeps any character intact.
            If TypeOf [Object] Is String Then
                'strings should be base64 encoded because their content must be run through a url encode/decode step on xml-rpc calls.  
                'the base64encoded values are unreadable by the server so that the xmlrpc portion of this object does not reveal
                'poisonous text.
                Return Convert.ToBase64String(_utf8.GetBytes(CType([Object], String)))
            End If

            Return [Object]

        End Get
        Set(ByVal value As Object)
            ' Every incoming string is treated as base64. Text that is not valid base64 makes
            ' Convert.FromBase64String throw a FormatException.
            If TypeOf value Is String Then
                'strings should be base64 encoded because their content must be run through a url encode/decode step on xml-rpc calls.  
                'the base64encoded values are unreadable by the server so that the xmlrpc portion of this object does not reveal
                'poisonous text.
                [Object] = _utf8.GetString(Convert.FromBase64String(CType(value, String)))
            Else
                [Object] = value
            End If
        End Set
    End Property

    Public Shared Function WrapValues(ByVal values As ICollection) As DataSourceValue()

        Dim list As New List(Of DataSourceValue)

        ' values must not be Nothing. Order is kept.
        For Each o As Object In values
            list.Add(New DataSourceValue(o))
        Next

        ' Empty input yields Nothing, not an empty array. UnWrapValues loops over its
        ' argument, so pass this result to it only after checking for Nothing.
        If list.Count = 0 Then Return Nothing

        Return list.ToArray

    End Function

    Public Shared Function UnWrapValues(ByVal wrappers() As DataSourceValue) As Object()

        Dim list As New ArrayList
        For Each val As DataSourceValue In wrappers
            list.Add(val.Object)
        Next
        Return list.ToArray

    End Function

End Class
