''' <summary>
''' Turns occurrence bounds into a readable label, where gt is an exclusive lower bound, lt an
''' exclusive upper bound and 0 means unbounded. For example, gt=0 with lt=2 gives "Unique Values",
''' gt=3 with lt=5 gives "exactly 4 occurrences", and gt=1 with lt=0 gives "Duplicate Values". The
''' pattern variant reuses these labels and replaces the word Values with Patterns.
''' </summary>
Public Class LOVDescriptionFactory
    Public Shared Function ListCardinalityDescription(ByVal gt As Integer, ByVal lt As Integer) As String
        If lt = 2 AndAlso gt = 0 Then
            Return "Unique Values"
        End If
        If gt > 0 AndAlso lt > 0 Then
            If lt = gt + 2 Then
                Return "Values with exactly " & (gt + 1).ToString & " occurrences"
            End If
            Return "Values with more than " & gt.ToString & " and less than " & lt.ToString & " occurrences"
        End If
        If gt > 0 AndAlso lt = 0 Then
            If gt = 1 Then
                Return "Duplicate Values"
            End If
            Return "Values with more than " & gt.ToString & " occurrences"
        End If
        If lt > 0 AndAlso gt = 0 Then
            Return "Values with less than " & lt.ToString & " occurrences"
        End If
        Return "List of Values"
    End Function
    Public Shared Function PatternCardinalityDescription(ByVal gt As Integer, ByVal lt As Integer) As String
        Return ListCardinalityDescription(gt, lt).Replace("Values", "Patterns")
    End Function
End Class
