Public Class RepositoryMostRecentConnections

    Const MRU_MAX_LENGTH As Integer = 20

    ''' <summary>
    ''' Returns the persisted list itself, not a copy, so changes made through it are saved with the
    ''' settings.
    ''' </summary>
    Public Shared ReadOnly Property Connections() As System.Collections.IList
        Get
            Return ApplicationProperties.Properties.RecentRepositoryDataSources
        End Get
    End Property

    ''' <summary>
    ''' With 20 entries and ds new, the insert makes 21 and the entry at index 20 is dropped; if ds
    ''' is already listed the count stays the same.
    ''' </summary>
    Public Shared Sub MakeMostMRU(ByVal ds As DataSource)
        'If it already is in the list, remove it
        'Then add it at position 0
        'If necessary, trim the list, removing the last one.

        Dim mruList As System.Collections.IList = ApplicationProperties.Properties.RecentRepositoryDataSources
        Dim i As Integer = mruList.IndexOf(ds)
        If i >= 0 Then
            mruList.RemoveAt(i)
        End If

        mruList.Insert(0, ds)

        ' A loop rather than one removal, so a longer list loaded from settings is also cut to 20.
        While mruList.Count > MRU_MAX_LENGTH
            mruList.RemoveAt(MRU_MAX_LENGTH)
        End While
    End Sub

End Class
