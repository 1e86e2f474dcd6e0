' Keeps key/password pairs in a list. On a lookup miss it asks the assigned PasswordProvider for
' the password and stores the answer, so a key is requested again only after ClearPasswordCache or
' after a provider call that threw.
Imports System.Collections

Public Class PasswordCache
    Private _passwordCache As New ArrayList()
    Private _passwordProvider As IPasswordProvider

    Public ReadOnly Property Entries() As ArrayList
        Get
            Return _passwordCache
        End Get
    End Property

    Public Sub ClearPasswordCache()
        _passwordCache.Clear()
    End Sub

    Protected Function GetPassword(ByVal o As Object) As String
        Dim de As DictionaryEntry
        ' Linear search using o.Equals against each stored key, where the first match wins. A miss
        ' with no provider set fails at the RequestPassword call.
        For Each de In Entries
            If (o.Equals(de.Key)) Then
                Return CType(de.Value, String)
            End If
        Next
        'now, ask user for name

        Try
            Dim pwd As String = PasswordProvider.RequestPassword(o.ToString(), Nothing)
            Entries.Add(New DictionaryEntry(o, pwd))
            Return pwd
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Property PasswordProvider() As IPasswordProvider
        Get
            Return _passwordProvider
        End Get
        Set(ByVal Value As IPasswordProvider)
            _passwordProvider = Value
        End Set
    End Property
End Class
