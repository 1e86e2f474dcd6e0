''' <summary>Stores Two Parallel Arraylists of Keys and Values</summary>
<Serializable()> _
Public Class StringPropertySet

    ''' <summary>
    ''' Keys and Values are parallel lists: index i in Keys belongs to index i in Values, so
    ''' every add or remove must touch both at the same index.
    ''' </summary>
    Public Keys As New ArrayList
    Public Values As New ArrayList

    Public Sub Add(ByVal Key As String, ByVal Value As String)
        Dim i As Integer = Keys.IndexOf(Key)
        If (i < 0) Then
            Keys.Add(Key)
            Values.Add(Value)
        Else
            ' Add rejects a key that is already present; use the Item setter to overwrite an
            ' existing value.
            Throw New ArgumentException("Value already exists")
        End If
    End Sub

    ''' <summary>
    ''' New keys are appended; existing keys keep their position and only the value is replaced.
    ''' </summary>
    Private Sub Upsert(ByVal key As String, ByVal value As String)
        Dim i As Integer = Keys.IndexOf(key)
        If (i < 0) Then
            Keys.Add(key)
            Values.Add(value)
        Else
            Values(i) = value
        End If
    End Sub


    ''' <summary>
    ''' Get the property for a given Key
    ''' </summary>
    ''' <value>The value of the property, or Nothing if not found</value>
    ''' <remarks>No warning is given if the property already exists. Duplicate properties will overwrite each other</remarks>
    Default Public Property Item(ByVal Key As String) As String
        Get
            ' IndexOf is a linear scan with case-sensitive string comparison; a missing key
            ' reads as Nothing.
            Dim i As Integer = Keys.IndexOf(Key)
            If i < 0 Then
                Return Nothing
            Else
                Return Values(i)
            End If
        End Get
        Set(ByVal value As String)
            Upsert(Key, value)
        End Set
    End Property

    ''' <summary>
    ''' Removes the property associated with the specified key
    ''' </summary>
    Public Sub Remove(ByVal key As String)
        Dim i As Integer = Keys.IndexOf(key)
        If i >= 0 Then
            Keys.RemoveAt(i)
            Values.RemoveAt(i)
        End If
    End Sub

    ''' <summary>
    ''' Removes all properties from the property set
    ''' </summary>
    Public Sub Clear()
        Keys.Clear()
        Values.Clear()
    End Sub
End Class
