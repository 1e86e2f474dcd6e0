''' <summary>
''' Keeps row selections consistent across the two source datasets of a DatasetComparison and its
''' left, right, left-inner and right-inner result handles. SelectRows routes an incoming selection
''' by identifier to one of three handlers. Each handler translates the selected indexes through the
''' comparison's integer mapping arrays and sends derived selections for the other datasets to
''' RowHighlightManager through highlight. When IgnoreDuplicates is set, selections are widened so
''' that every row sharing a mapped value is picked too. The _reentrant flag makes any SelectRows
''' call that arrives while a selection is still being propagated return at once.
''' </summary>
Public Class DatasetComparisonHighlightManager
    Implements IHighlightRows

    ''' <summary>
    ''' Comparison whose source identifiers, result handles and mapping arrays are read afresh on
    ''' every selection.
    ''' </summary>
    Private _dsc As DatasetComparison
    ''' <summary>
    ''' True while SelectRows is propagating a selection; it is cleared on both the normal path and
    ''' the exception path.
    ''' </summary>
    Private _reentrant As Boolean


#Region "Singleton"
    Private Shared instances As New Dictionary(Of String, DatasetComparisonHighlightManager)

    ''' <summary>
    ''' Registers with RowHighlightManager on construction, so the instance takes part in
    ''' highlighting as soon as it exists; Detach reverses this.
    ''' </summary>
    Private Sub New(ByVal dsc As DatasetComparison)
        _dsc = dsc
        RowHighlightManager.Attach(Me)
    End Sub

    Public Sub Detach()
        ' Any exception while detaching is swallowed, so Detach never throws.
        Try
            RowHighlightManager.Detach(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each call constructs, and therefore attaches, a new manager instead of returning a stored
    ''' one.
    ''' </summary>
    Public Shared Function GetInstance(ByVal dsc As DatasetComparison) As DatasetComparisonHighlightManager
        Return New DatasetComparisonHighlightManager(dsc)
    End Function
#End Region
    Public Sub ClearSelection() Implements IHighlightRows.ClearSelection

    End Sub

    Public Sub NavigateToFirstSelection() Implements IHighlightRows.NavigateToFirstSelection

    End Sub

    ''' <summary>
    ''' Dispatch depends on which dataset raised the selection; an identifier that matches none of
    ''' the six handles is ignored.
    ''' </summary>
    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainExisting As Boolean) Implements IHighlightRows.SelectRows
        Try
            ' Each highlight sent below may lead back into SelectRows; a nested call returns here
            ' instead of starting another propagation.
            If _reentrant Then Exit Sub
            _reentrant = True

            If Identifier = _dsc.SourceLeft.Identifier OrElse Identifier = _dsc.SourceRight.Identifier Then
                SourceRowsSelected(Identifier, indices, retainExisting)
            ElseIf Identifier = _dsc.ResultHandle(DatasetComparison.ResultSet.Left).Identifier _
                OrElse Identifier = _dsc.ResultHandle(DatasetComparison.ResultSet.Right).Identifier Then
                ResultOuterRowsSelected(Identifier, indices, retainExisting)
            ElseIf Identifier = _dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier _
                OrElse Identifier = _dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier Then
                ResultInnerRowsSelected(Identifier, indices, retainExisting)
            End If


            _reentrant = False

        Catch ex As Exception
            ' Resetting here as well keeps one exception from leaving every later selection
            ' ignored.
            _reentrant = False

        End Try
    End Sub

    ''' <summary>
    ''' Maps a selection made in an inner result back to rows in both sources, and to the matching
    ''' rows of the other inner result.
    ''' </summary>
    Private Sub ResultInnerRowsSelected(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainExisting As Boolean)
        Try
            Dim primarySource As String = _dsc.SourceLeft.Identifier
            Dim primaryResult() As Integer = _dsc.ResultLeft
            Dim primaryInnerResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier
            Dim primaryInnerResult() As Integer = _dsc.ResultLeftInner

            Dim secondarySource As String = _dsc.SourceRight.Identifier
            Dim secondaryResult() As Integer = _dsc.ResultRight
            Dim secondInnerResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier
            Dim secondaryInnerResult() As Integer = _dsc.ResultRightInner

            Dim leftSource As Boolean = Identifier = primaryInnerResultID


            ' The roles are swapped so that the code below is written once for whichever inner
            ' result was selected.
            If Not leftSource Then
                primarySource = _dsc.SourceRight.Identifier
                primaryResult = _dsc.ResultRight
                primaryInnerResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier
                primaryInnerResult = _dsc.ResultRightInner

                secondarySource = _dsc.SourceLeft.Identifier
                secondaryResult = _dsc.ResultLeft
                secondInnerResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier
                secondaryInnerResult = _dsc.ResultLeftInner

            End If


            Dim row(indices.Length - 1) As Integer
            Dim secondaryRow(indices.Length - 1) As Integer


            For i As Integer = 0 To indices.Length - 1 Step 1
                ' Worked example: if the selected inner index is 2, ResultLeftInner(2) = 7 and
                ' ResultLeft(7) = 4, then left source row 7 and right source row 4 are
                ' highlighted.
                Dim res As Integer = primaryInnerResult(indices(i))
                row(i) = res
                secondaryRow(i) = primaryResult(res)

            Next

            ' With IgnoreDuplicates set, each highlight is widened to all rows whose mapping value
            ' equals that of a selected row. The selected inner result itself is re-selected in
            ' the same way.
            If Not _dsc.IgnoreDuplicates Then
                highlight(primarySource, row, retainExisting)
                highlight(secondarySource, secondaryRow, retainExisting)
            Else
                'For duplicate rows
                selectDuplicateRowsBySampleIndex(primarySource, primaryResult, row, retainExisting)
                selectDuplicateRowsBySampleIndex(secondarySource, secondaryResult, secondaryRow, retainExisting)
                selectDuplicateRowsBySampleIndex(primaryInnerResultID, primaryInnerResult, indices, retainExisting)
            End If


            ' In both branches, the other inner result's rows are selected when their value is one
            ' of the matched secondary rows.
            selectAllRowIndiciesForResultValues(secondInnerResultID, secondaryInnerResult, secondaryRow, retainExisting)

            ' Empty index lists are sent for both outer results, because a selection in an inner
            ' result has no outer rows.
            highlight(_dsc.ResultHandle(DatasetComparison.ResultSet.Left).Identifier, New Integer() {}, retainExisting)
            highlight(_dsc.ResultHandle(DatasetComparison.ResultSet.Right).Identifier, New Integer() {}, retainExisting)


        Catch ex As System.Exception


        End Try
    End Sub

    ''' <summary>
    ''' Maps a selection made in an outer result back to the source rows of the same side, and sends
    ''' empty selections to every other dataset.
    ''' </summary>
    Private Sub ResultOuterRowsSelected(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainExisting As Boolean)
        Try
            Dim primarySource As String = _dsc.SourceLeft.Identifier
            Dim secondarySource As String = _dsc.SourceRight.Identifier
            ' Holds the result array of the same side as primarySource: ResultLeft, or ResultRight
            ' after the swap. It is only read when IgnoreDuplicates is set.
            Dim secondaryResult() As Integer = _dsc.ResultLeft


            Dim outerResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.Left).Identifier
            Dim primaryOuterResult() As Integer = _dsc.ResultLeftOuter


            Dim leftSource As Boolean = Identifier = outerResultID

            If Not leftSource Then
                primarySource = _dsc.SourceRight.Identifier
                secondarySource = _dsc.SourceLeft.Identifier
                secondaryResult = _dsc.ResultRight

                outerResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.Right).Identifier
                primaryOuterResult = _dsc.ResultRightOuter

            End If


            Dim row(indices.Length - 1) As Integer

            For i As Integer = 0 To indices.Length - 1 Step 1
                ' Each selected outer index gives a source row; for example, ResultLeftOuter(1) =
                ' 9 highlights left source row 9.
                row(i) = primaryOuterResult(indices(i))
            Next

            ' In the duplicates branch, all outer rows pointing at the chosen source rows are
            ' re-selected. Source rows that share those rows' result values are selected as well.
            If Not _dsc.IgnoreDuplicates Then
                highlight(primarySource, row, retainExisting)
            Else
                '*** For duplicate rows
                selectAllRowIndiciesForResultValues(Identifier, primaryOuterResult, row, retainExisting)
                selectDuplicateRowsBySampleIndex(primarySource, secondaryResult, row, retainExisting)

            End If

            ' Both inner results, the other outer result and the other source are each sent an
            ' empty index list.
            highlight(_dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier, New Integer() {}, retainExisting)
            highlight(_dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier, New Integer() {}, retainExisting)

            highlight(_dsc.ResultHandle(If(leftSource, DatasetComparison.ResultSet.Right, DatasetComparison.ResultSet.Left)).Identifier, New Integer() {}, retainExisting)

            highlight(secondarySource, New Integer() {}, retainExisting)

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps a selection made in a source dataset to the other source, to this side's inner and
    ''' outer results, and to the other side's inner result.
    ''' </summary>
    Private Sub SourceRowsSelected(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainExisting As Boolean)
        Try


            Dim primarySource As String = _dsc.SourceLeft.Identifier
            Dim primaryResult() As Integer = _dsc.ResultLeft
            Dim primaryInnerResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier
            Dim primaryInnerResult() As Integer = _dsc.ResultLeftInner
            Dim primaryOuterResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.Left).Identifier
            Dim primaryOuterResult() As Integer = _dsc.ResultLeftOuter


            Dim secondarySource As String = _dsc.SourceRight.Identifier
            Dim secondaryResult() As Integer = _dsc.ResultRight
            Dim secondInnerResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier
            Dim secondaryInnerResult() As Integer = _dsc.ResultRightInner
            Dim secondOuterResultID As String = _dsc.ResultHandle(DatasetComparison.ResultSet.Right).Identifier


            Dim leftSource As Boolean = Identifier = _dsc.SourceLeft.Identifier


            If Not leftSource Then
                primarySource = _dsc.SourceRight.Identifier
                primaryResult = _dsc.ResultRight
                primaryInnerResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.RightInner).Identifier
                primaryInnerResult = _dsc.ResultRightInner
                primaryOuterResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.Right).Identifier
                primaryOuterResult = _dsc.ResultRightOuter

                secondarySource = _dsc.SourceLeft.Identifier
                secondaryResult = _dsc.ResultLeft
                secondInnerResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.LeftInner).Identifier
                secondaryInnerResult = _dsc.ResultLeftInner
                secondOuterResultID = _dsc.ResultHandle(DatasetComparison.ResultSet.Left).Identifier
            End If


            Dim outerRow As New List(Of Integer)
            Dim outerRowNegative As New List(Of Integer)

            For Each s As Integer In indices
                ' The value's sign decides the target. A value of 6 or more names matched row 6 in
                ' the other source and goes into outerRowNegative. A value of -5 names
                ' outer-result index 4 and goes into outerRow.
                Dim outer As Integer = primaryResult(s)

                If outer >= 0 Then
                    outerRowNegative.Add(outer)
                Else
                    outerRow.Add((-outer - 1)) 'The negative value -n represents index n - 1
                End If

            Next

            Dim innerRow As New List(Of Integer)

            ' This sorts indices in place, so from here on the caller's array is in ascending
            ' order.
            getAllRowIndiciesForResultValues(primaryInnerResult, indices, innerRow)


            ' Without IgnoreDuplicates, the three derived lists are highlighted directly.
            ' Otherwise each list, and the source selection itself, is widened to all rows that
            ' share a mapped value.
            If Not _dsc.IgnoreDuplicates Then
                highlight(secondarySource, outerRowNegative.ToArray, retainExisting)
                highlight(primaryInnerResultID, innerRow.ToArray, retainExisting)
                highlight(primaryOuterResultID, outerRow.ToArray, retainExisting)

            Else

                selectDuplicateRowsBySampleIndex(primarySource, primaryResult, indices, retainExisting)
                selectDuplicateRowsBySampleIndex(secondarySource, secondaryResult, outerRowNegative.ToArray, retainExisting)
                selectDuplicateRowsBySampleIndex(primaryInnerResultID, primaryInnerResult, innerRow.ToArray, retainExisting)
                selectDuplicateRowsBySampleIndex(primaryOuterResultID, primaryOuterResult, outerRow.ToArray, retainExisting)

            End If

            ' In both branches, the other inner result's rows are selected when their value is one
            ' of the matched other-source rows.
            selectAllRowIndiciesForResultValues(secondInnerResultID, secondaryInnerResult, outerRowNegative.ToArray, retainExisting)

            ' The other side's outer result is sent an empty index list.
            highlight(secondOuterResultID, New Integer() {}, retainExisting)


        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the mapping values at the selected indexes, then selects every index that holds one of
    ''' those values. For example, if sourceValues = {4, 4, 1} and selectedIndexes = {0}, indexes 0
    ''' and 1 are selected. An empty selection sends an empty highlight.
    ''' </summary>
    Private Sub selectDuplicateRowsBySampleIndex(ByVal id As String, ByVal sourceValues() As Integer, ByVal selectedIndexes() As Integer, ByVal retainExisting As Boolean)

        Dim values(selectedIndexes.Length - 1) As Integer

        For i As Integer = 0 To selectedIndexes.Length - 1

            values(i) = sourceValues(selectedIndexes(i))

        Next

        selectAllRowIndiciesForResultValues(id, sourceValues, values, retainExisting)

    End Sub

    ''' <summary>
    ''' Same scan as the overload below, except that matching indexes are split by the sign of their
    ''' value into two lists.
    ''' </summary>
    <Obsolete()> Private Sub getAllRowIndiciesForResultValues(ByVal anArray() As Integer, ByVal someValuesToLookFor() As Integer,
        ByVal gteZeroIndexes As List(Of Integer), ByVal ltZeroIndexes As List(Of Integer))

        Array.Sort(someValuesToLookFor)

        For i As Integer = 0 To anArray.Length - 1
            Dim result As Integer = anArray(i)
            If Array.BinarySearch(someValuesToLookFor, result) >= 0 Then

                If result >= 0 Then
                    gteZeroIndexes.Add(i)
                Else
                    ltZeroIndexes.Add(i)
                End If
            End If

        Next

    End Sub

    Private Sub getAllRowIndiciesForResultValues(ByVal anArray() As Integer, ByVal someValuesToLookFor() As Integer, ByVal theIndexes As List(Of Integer))

        ' BinarySearch needs a sorted array, and the caller's array is sorted in place. The scan
        ' costs one search for each entry of anArray.
        Array.Sort(someValuesToLookFor)

        For i As Integer = 0 To anArray.Length - 1
            If Array.BinarySearch(someValuesToLookFor, anArray(i)) >= 0 Then
                theIndexes.Add(i)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Collects, in ascending order, every index of anArray whose value occurs in
    ''' someValuesToLookFor, and highlights those indexes on id. No match yields an empty highlight.
    ''' </summary>
    Private Sub selectAllRowIndiciesForResultValues(ByVal id As String, ByVal anArray() As Integer, ByVal someValuesToLookFor() As Integer, ByVal retainExisting As Boolean)


        Array.Sort(someValuesToLookFor)
        Dim retList As New List(Of Integer)

        For i As Integer = 0 To anArray.Length - 1
            If Array.BinarySearch(someValuesToLookFor, anArray(i)) >= 0 Then
                retList.Add(i)
            End If

        Next

        highlight(id, retList.ToArray, retainExisting)
    End Sub

    ''' <summary>
    ''' Every highlight is sent with this manager as the sender; retain is passed through unchanged.
    ''' </summary>
    Private Sub highlight(ByVal id As String, ByVal indexes() As Integer, ByVal retain As Boolean)
        RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(id, indexes, retain))
    End Sub
End Class
