' Defines the vocabulary of search keys and builds search entries from values, either as
' RepositorySearchAttribute lists or as ArrayLists of DictionaryEntry. Key strings are the enum
' member names. Date keys also get derived keys, made by appending a date-component name, such as
' "Created Month". Each date value expands into six entries, one per format. AllKnownKeyTerms
' lists every base and derived key, and AllKnownKeySearchTerms converts that list to the
' upper-cased search form.
Imports Replay.StringHelper

Public Class SearchTermFactory

#Region "Search Terms"

    ''' <summary>
    ''' Suffix names appended to a date key by KeyTerm(term, dateComponent); AddTerms writes one
    ''' entry for each of these per date.
    ''' </summary>
    Public Enum KnownKeyDateTerms
        Month
        Time
        Year
        Day
        [Date]
    End Enum

    ''' <summary>
    ''' The member names are the stored key strings, so renaming a member changes which existing
    ''' attributes a search will match. The trailing notes list the objects said to use each key.
    ''' </summary>
    Public Enum KnownKeyTerms
        Description         ' RepositoryObject, DataSourceCommandBase, Annotation, DatasetComparison
        Created             ' RepositoryObject, DataSourceCommandBase, DataRow, DatasetComparison
        Modified            ' RepositoryObject, DataSourceCommandBase
        Owner               ' RepositoryObject
        Type                ' RepositoryObject
        Cluster             ' DataSource
        Catalog             ' DataSource, DataSourceTable, DataSourceAggregate?
        Schema              ' DataSource, DataSourceTable, DataSourceAggregate ?
        [Object]              ' DataSourceTable, DataSourceAggregate ?
        Column              ' DataSourceTable, DataSourceField, DataSourceAggregate ?
        Database            ' DataSource
        Username            ' DataSource
        Vendor              ' DataSource
        Path                ' DataSource
        Provider            ' DataSource
        Rows                ' Supporting DataSourceCommand
        [Error]               ' DataSourceRuleTreeCommand
    End Enum

#End Region

    ''' <summary>
    ''' Only these keys receive the Month/Time/Year/Day/Date variants in AllKnownKeyTerms.
    ''' IsKnownDateKeyTerm matches only these base names.
    ''' </summary>
    Public Shared ReadOnly KnownDateKeyTerms() As KnownKeyTerms = New KnownKeyTerms() {KnownKeyTerms.Created, _
                                                                                       KnownKeyTerms.Modified}
    Public Shared ReadOnly KnownNumericKeyTerms() As KnownKeyTerms = New KnownKeyTerms() {KnownKeyTerms.Rows}

    ''' <summary>
    ''' The result holds the 17 base names followed by 2 × 5 date variants, 27 entries in total,
    ''' such as "Modified Year".
    ''' </summary>
    Public Shared Function AllKnownKeyTerms() As List(Of String)
        Dim l As New List(Of String)
        For Each v As KnownKeyTerms In [Enum].GetValues(GetType(KnownKeyTerms))
            l.Add(KeyTerm(v))
        Next
        For Each v As KnownKeyTerms In KnownDateKeyTerms
            For Each d As KnownKeyDateTerms In [Enum].GetValues(GetType(KnownKeyDateTerms))
                l.Add(KeyTerm(v, d))
            Next
        Next

        Return l
    End Function

    Public Shared Function AllKnownKeySearchTerms() As List(Of String)
        Dim l As New List(Of String)
        For Each s As String In AllKnownKeyTerms()
            l.Add(RepositorySearchAttribute.SearchTerm(s))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Only base names match, so "Created" returns True but "Created Month" returns False.
    ''' </summary>
    Public Shared Function IsKnownDateKeyTerm(ByVal s As String) As Boolean
        Return IsKnownKeyTerm(KnownDateKeyTerms, s)
    End Function

    Public Shared Function IsKnownNumericKeyTerm(ByVal s As String) As Boolean
        Return IsKnownKeyTerm(KnownNumericKeyTerms, s)
    End Function

    Public Shared Function IsKnownKeyTerm(ByVal terms() As KnownKeyTerms, ByVal s As String) As Boolean
        For Each k As KnownKeyTerms In terms
            ' Both sides are upper-cased, so "rows", "Rows" and "ROWS" all match.
            If CType(k, System.Enum).ToString.ToUpper = s.ToUpper Then Return True
        Next
        Return False
    End Function


    Public Shared Function KeyTerm(ByVal term As KnownKeyTerms) As String
        ' Static caches the name array after the first call. Indexing it by the enum value works
        ' because the members take the default values 0, 1, 2… in declaration order, which is the
        ' order GetNames returns.
        Static dd() As String = [Enum].GetNames(GetType(KnownKeyTerms))
        Return dd(term)
    End Function

    Public Shared Function KeyTerm(ByVal term As KnownKeyDateTerms) As String
        Static dd() As String = [Enum].GetNames(GetType(KnownKeyDateTerms))
        Return dd(term)
    End Function

    Public Shared Function KeyTerm(ByVal term As KnownKeyTerms, ByVal dateComponent As KnownKeyDateTerms) As String
        ' Gives, for example, "Created Month"; the component's ToString is its member name, the
        ' same text KeyTerm(dateComponent) returns.
        Return KeyTerm(term) & " " & CType(dateComponent, System.Enum).ToString()
    End Function

    Public Shared Sub AddTerms(ByVal terms As List(Of RepositorySearchAttribute), ByVal term As KnownKeyTerms, ByVal i As Integer)
        ' Integers are stored as decimal text, and zero is still added, whereas the string
        ' overloads skip empty values.
        terms.Add(New RepositorySearchAttribute(KeyTerm(term), i.ToString()))
    End Sub

    Public Shared Sub AddTerms(ByVal terms As ArrayList, ByVal term As KnownKeyTerms, ByVal i As Integer)
        terms.Add(New DictionaryEntry(KeyTerm(term), i.ToString()))
    End Sub

    Public Shared Sub AddTerms(ByVal terms As List(Of RepositorySearchAttribute), ByVal term As KnownKeyTerms, ByVal s As String)
        ' In Visual Basic, Nothing compares equal to "", so both Nothing and empty strings add no
        ' entry.
        If Not s = "" Then
            terms.Add(New RepositorySearchAttribute(KeyTerm(term), s))
        End If
    End Sub

    Public Shared Sub AddTerms(ByVal terms As ArrayList, ByVal term As KnownKeyTerms, ByVal s As String)
        If Not s = "" Then
            terms.Add(New DictionaryEntry(KeyTerm(term), s))
        End If
    End Sub

    Public Shared Sub AddTerms(ByVal terms As ArrayList, ByVal term As KnownKeyTerms, ByVal d As DateTime)
        ' Nothing here means the default DateTime (midnight on 1 January of year 1), so that value
        ' adds no entries.
        If Not d = Nothing Then
            ' The "s" format is the sortable yyyy-MM-ddTHH:mm:ss form. The month and weekday
            ' entries below use full names from the current culture, and the Date entry combines
            ' two-digit day, month name and four-digit year.
            terms.Add(New DictionaryEntry(KeyTerm(term), String.Format("{0:s}", d)))
            terms.Add(New DictionaryEntry(KeyTerm(term, KnownKeyDateTerms.Month), String.Format("{0:MMMM}", d)))
            terms.Add(New DictionaryEntry(KeyTerm(term, KnownKeyDateTerms.Time), String.Format("{0:HH:mm:ss}", d)))
            terms.Add(New DictionaryEntry(KeyTerm(term, KnownKeyDateTerms.Year), String.Format("{0:yyyy}", d)))
            terms.Add(New DictionaryEntry(KeyTerm(term, KnownKeyDateTerms.Day), String.Format("{0:dddd}", d)))
            terms.Add(New DictionaryEntry(KeyTerm(term, KnownKeyDateTerms.Date), String.Format("{0:dd} {0:MMMM} {0:yyyy}", d)))
        End If
    End Sub

    Public Shared Sub AddTerms(ByVal terms As List(Of RepositorySearchAttribute), ByVal term As KnownKeyTerms, ByVal d As DateTime)
        ' This overload writes the same six keys and formats as the ArrayList overload, but wraps
        ' each as a RepositorySearchAttribute, whose constructor normalises both strings.
        If Not d = Nothing Then
            terms.Add(New RepositorySearchAttribute(KeyTerm(term), String.Format("{0:s}", d)))
            terms.Add(New RepositorySearchAttribute(KeyTerm(term, KnownKeyDateTerms.Month), String.Format("{0:MMMM}", d)))
            terms.Add(New RepositorySearchAttribute(KeyTerm(term, KnownKeyDateTerms.Time), String.Format("{0:HH:mm:ss}", d)))
            terms.Add(New RepositorySearchAttribute(KeyTerm(term, KnownKeyDateTerms.Year), String.Format("{0:yyyy}", d)))
            terms.Add(New RepositorySearchAttribute(KeyTerm(term, KnownKeyDateTerms.Day), String.Format("{0:dddd}", d)))
            terms.Add(New RepositorySearchAttribute(KeyTerm(term, KnownKeyDateTerms.Date), String.Format("{0:dd} {0:MMMM} {0:yyyy}", d)))
        End If
    End Sub

End Class
