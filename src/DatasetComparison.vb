' Compares two repository tables and records, for every source row, whether it found a partner on
' the other side and which one. Execute loads both sources, runs setDifference, persists itself
' and then persists four result sets: unmatched left, matched left, matched right and unmatched
' right. setDifference sorts each table by its side's mappings and walks both sorted arrays in
' step, like a merge. It then restores original row order in ResultLeft and ResultRight and builds
' the outer arrays for unmatched rows. BuildResultSet and the inner properties read those arrays
' with the counts in Progress, so they need a completed run.
Partial Public Class DatasetComparison
	Inherits RepositoryObject
	Implements IRepositoryObjectExecutable

	''' <summary>
	''' Slot 0 holds the left source and slot 1 the right; SourceLeft and SourceRight read and write
	''' these slots.
	''' </summary>
	<Xml.Serialization.XmlIgnore()> Public Sources(1) As RepositoryObjectHandle

	Private _ignoreDuplicates As Boolean
	Private _comparisons As ComparisonCollection = New ComparisonCollection
	''' <summary>
	''' Indexed by ResultSet; a set flagged here is persisted in full by PersistResultSets whatever
	''' its size.
	''' </summary>
	Public RequiredResults(3) As Boolean
	Public ResultHandles(3) As RepositoryObjectHandle
	''' <summary>
	''' Four arrays: 0 holds per-left-row matches, 1 per-right-row matches, 2 the left outer rows
	''' and 3 the right outer rows.
	''' </summary>
	Private _compResults(3)() As Integer
	''' <summary>
	''' Computed on first read from the match arrays, and cleared by setDifference so that a new run
	''' recomputes it.
	''' </summary>
	Private _resultLeftInner() As Integer
	Private _resultRightInner() As Integer
	Private _progress As DifferenceStatistics = New DifferenceStatistics

	''' <summary>
	''' The values 0 to 3 double as indexes into RequiredResults, ResultHandles and ResultCount, and
	''' BuildResultSet treats values below 2 as the left side.
	''' </summary>
	Enum ResultSet
		Left
		LeftInner
		RightInner
		Right
	End Enum
	Enum Action As Long
		SortLeft
		SortRight
		Difference
	End Enum

	<Obsolete()> Public Sub New()
	End Sub
	Public Sub New(ByVal rep As Repository)
		Description = "New Comparison"
		Repository = rep
	End Sub

	Public Property SourceLeft() As RepositoryObjectHandle
		Get
			Return Sources(0)
		End Get
		Set(ByVal Value As RepositoryObjectHandle)
			Sources(0) = Value
		End Set
	End Property

	Public Property SourceRight() As RepositoryObjectHandle
		Get
			Return Sources(1)
		End Get
		Set(ByVal Value As RepositoryObjectHandle)
			Sources(1) = Value
		End Set
	End Property

	Public Property IgnoreDuplicates() As Boolean
		Get
			Return _ignoreDuplicates
		End Get
		Set(ByVal value As Boolean)
			_ignoreDuplicates = value
		End Set
	End Property

	Public Property Comparisons() As ComparisonCollection
		Get
			Return _comparisons
		End Get
		Set(ByVal value As ComparisonCollection)
			_comparisons = value
		End Set
	End Property

	Public Property RequiredResult(ByVal result As ResultSet) As Boolean
		Get
			Return RequiredResults(result)
		End Get
		Set(ByVal value As Boolean)
			RequiredResults(result) = value
		End Set
	End Property

	Public Overrides Function References() As RepositoryObjectHandleCollection
		Dim cols As RepositoryObjectHandleCollection = New RepositoryObjectHandleCollection
		cols.Add(Me.SourceLeft)
		cols.Add(Me.SourceRight)

		Return cols
	End Function

	Public Property ResultHandle(ByVal res As ResultSet) As RepositoryObjectHandle
		Get
			Return ResultHandles(res)
		End Get
		Set(ByVal Value As RepositoryObjectHandle)
			ResultHandles(res) = Value
		End Set
	End Property

	''' <summary>
	''' Each name is the trimmed description, or "Difference" when the description is blank,
	''' followed by the enum name; the description "Sales" gives "Sales Left", "Sales LeftInner",
	''' "Sales RightInner" and "Sales Right".
	''' </summary>
	Public Sub buildResultHandles()
		Dim s As String = "Difference"
		If Me.Description.Trim <> "" Then
			s = Me.Description.Trim
		End If
		For i As Integer = 0 To Me.ResultHandles.Length - 1
			Me.ResultHandles(i) = New RepositoryObjectHandle(s & " " & [Enum].GetName(GetType(ResultSet), i))
		Next
	End Sub


	Private Sub PersistResultSets()
		For t As Integer = 0 To 3
			' A set with fewer than 1000 rows, or one flagged in RequiredResults, is stored in
			' full. Larger optional sets are stored as a placeholder that carries only the row
			' count from Progress, so Progress must already hold this run's counts.
			If Me.RequiredResults(t) OrElse Progress.ResultCount(t) < 1000 Then
				PersistResultSet(CType(t, ResultSet))
			Else
				PersistEmptyResultSet(CType(t, ResultSet))
			End If
		Next
	End Sub

	Private Function PersistResultSet(ByVal resSet As ResultSet) As RepositoryObject
		Dim Table As DataTable = BuildResultSet(resSet)
		' BuildResultSet logs its errors and returns Nothing, so this turns that outcome into an
		' exception that names the set.
		If Table Is Nothing Then
			Throw New InvalidOperationException("Unable to build result set " & resSet.ToString())
		End If
		Dim dsro As DatasetComparisonResultSetRepositoryObject = New DatasetComparisonResultSetRepositoryObject(Table, Me, Me.ResultHandles(resSet), resSet)
		dsro.Persist()
		Return dsro
	End Function
	Private Sub PersistEmptyResultSet(ByVal resSet As ResultSet)
		Dim dsro As DatasetComparisonResultSetRepositoryObject = New DatasetComparisonResultSetRepositoryObject(Me, Me.ResultHandles(resSet), resSet, Me.Progress.ResultCount(resSet))
		dsro.Persist()
	End Sub
	Public Function Result(ByVal res As ResultSet) As DataTable
		Dim t As RepositoryObject
		t = Me.ResultObject(res)
		Return CType(t, IRepositoryObjectResult).Result
	End Function

	Public Function ResultObject(ByVal res As ResultSet) As RepositoryObject
		' When the repository has no object under the set's handle, the set is built from the
		' current match arrays and persisted on demand.
		Dim obj As RepositoryObject = Me.Repository.TryGetObject(ResultHandles(res))
		If obj Is Nothing Then
			obj = PersistResultSet(res)
		End If
		Return obj
	End Function

	Public Function BuildResultSet(ByVal resSet As ResultSet) As DataTable
		Try
			' Outer sets take the unmatched rows, inner sets the matched ones
			Dim selectUnmatched As Boolean
			Select Case resSet
				Case ResultSet.Left, ResultSet.Right
					selectUnmatched = True
				Case Else
					selectUnmatched = False
			End Select

			' Which side are we dealing with?
			Dim initialMatchSet As RepositoryObjectHandle
			Dim rowMatchMap() As Integer

			' Left (0) and LeftInner (1) read the left source with ResultLeft; RightInner (2) and
			' Right (3) read the right source with ResultRight.
			If resSet < 2 Then
				initialMatchSet = Me.SourceLeft
				rowMatchMap = Me.ResultLeft
			Else
				initialMatchSet = Me.SourceRight
				rowMatchMap = Me.ResultRight
			End If

			Dim inTable As DataTable = CType(Me.Repository.GetObject(initialMatchSet), IRepositoryObjectResult).Result
			Dim outTable As DataTable = inTable.Clone()
			' The match arrays are in original row order, so entry t belongs to inTable.Rows(t). A
			' negative entry marks an unmatched row, and rows are imported in source order.
			For t As Integer = 0 To rowMatchMap.Length - 1
				Dim pos As Integer = rowMatchMap(t)
				If selectUnmatched Then
					If pos < 0 Then
						outTable.ImportRow(inTable.Rows(t))
					End If
				Else
					If pos >= 0 Then
						outTable.ImportRow(inTable.Rows(t))
					End If
				End If
			Next
			Return outTable
		Catch ex As Exception
			' Any failure, such as a missing source or a missing match array, is logged, and
			' Nothing is returned below.
			TraceLog.Log(ex)
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' After a run, entry i for left row i is the original index of its matched right row. For an
	''' unmatched row it is -(p+1), where p is the position in the Left result set of the first row
	''' of its unmatched group.
	''' </summary>
	Public Property ResultLeft() As Integer()
		Get
			Return Me._compResults(0)
		End Get
		Set(ByVal Value As Integer())
			Me._compResults(0) = Value
		End Set
	End Property
	Public Property ResultRight() As Integer()
		Get
			Return Me._compResults(1)
		End Get
		Set(ByVal Value As Integer())
			Me._compResults(1) = Value
		End Set
	End Property
	''' <summary>
	''' One entry per row of the Left result set, in that set's order, holding the lowest original
	''' left row index of the same unmatched group.
	''' </summary>
	Public Property ResultLeftOuter() As Integer()
		Get
			Return Me._compResults(2)
		End Get
		Set(ByVal Value As Integer())
			Me._compResults(2) = Value
		End Set
	End Property
	Public Property ResultRightOuter() As Integer()
		Get
			Return Me._compResults(3)
		End Get
		Set(ByVal Value As Integer())
			Me._compResults(3) = Value
		End Set
	End Property

	<Xml.Serialization.XmlIgnore()> Public ReadOnly Property ResultLeftInner() As Integer()
		Get
			If Me._resultLeftInner Is Nothing Then
				Me._resultLeftInner = calculateResultInner(ResultLeft, Progress.ResultRowCount(ResultSet.LeftInner), ResultRight)
			End If
			Return Me._resultLeftInner
		End Get
	End Property
	<Xml.Serialization.XmlIgnore()> Public ReadOnly Property ResultRightInner() As Integer()
		Get
			If Me._resultRightInner Is Nothing Then
				Me._resultRightInner = calculateResultInner(ResultRight, Progress.ResultRowCount(ResultSet.RightInner), ResultLeft)
			End If
			Return Me._resultRightInner
		End Get
	End Property

	''' <summary>
	''' For each matched row of match, in original order, this stores the other side's entry for its
	''' partner, which is a row index on this same side. Without IgnoreDuplicates that index is the
	''' row itself; with it, every row of a duplicate run gets the lowest original index of that
	''' run. innerCount must equal the number of non-negative entries, as counted in Progress.
	''' </summary>
	Private Function calculateResultInner(ByVal match() As Integer, ByVal innerCount As Integer, ByVal otherMatch() As Integer) As Integer()
		Dim res(innerCount - 1) As Integer
		Dim counter As Integer
		For t As Integer = 0 To match.Length - 1
			Dim matchedRow As Integer = match(t)
			If matchedRow >= 0 Then
				res(counter) = otherMatch(matchedRow)
				counter += 1
			End If
		Next
		Return res

	End Function
	Public Sub Execute()
		'Do the work
		buildResultHandles()
		Dim leftTable As DataTable = CType(Me.Repository.GetObject(Me.SourceLeft), IRepositoryObjectResult).Result
		Dim rightTable As DataTable = CType(Me.Repository.GetObject(Me.SourceRight), IRepositoryObjectResult).Result
		setDifference(leftTable, rightTable)
		Me.Persist()
		PersistResultSets()

	End Sub

	Public Function ConfigureComparisons(ByVal l As DataTable, ByVal r As DataTable) As Boolean
		Dim notFailed As Boolean = True
		Try

			' Each Configure is tried on its own, so one missing column does not stop the other
			' mappings from being bound; the result is False if any of them failed.
			For Each rowComparison As DataRowComparison In Comparisons
				Try
					rowComparison.Left.Configure(l)
				Catch ex As Exception
					notFailed = False
				End Try
				Try
					rowComparison.Right.Configure(r)
				Catch ex As Exception
					notFailed = False
				End Try
			Next
			Return notFailed
		Catch ex As Exception
			Throw New ArgumentException("Unable to configure column mapping " & ex.Message)
		End Try
	End Function

	Private Sub setDifference(ByVal a As DataTable, ByVal b As DataTable)
		Try
			Dim o As ComparisonCollection = Me.Comparisons
			Me._progress = New DifferenceStatistics
			Me._progress.ExecutionStart = Now
			Me._progress.LeftSourceRowCount = a.Rows.Count
			Me._progress.RightSourceRowCount = b.Rows.Count
			If Not ConfigureComparisons(a, b) Then
				Throw New ArgumentException("Unable to configure column mappings")
			End If

			Dim posL As Integer
			Dim posR As Integer
			Dim matchCount As Integer
			Dim matchCountR As Integer
			Dim notMatchCount As Integer
			Dim notMatchCountR As Integer
			Dim firstDupL As Integer
			Dim firstDupR As Integer
			Dim comparisonResult As Integer
			Dim negativeMatch As Integer = -1
			Dim rowComparerL As DataRowSortComparer = o.MappedRowComparer(ComparisonCollection.ComparisonSide.Left)
			Dim rowComparerR As DataRowSortComparer = o.MappedRowComparer(ComparisonCollection.ComparisonSide.Right)
			' This starts as 0..n-1. SortData sorts it along with the rows, so afterwards
			' reorderLeft(i) is the original index of sortedLeft(i).
			Dim reorderLeft() As Integer = createNumberSeries(a.Rows.Count)
			Dim reorderRight() As Integer = createNumberSeries(b.Rows.Count)
			Dim sortedLeft() As DataRow = o.SortData(a, reorderLeft, rowComparerL)
			Dim sortedRight() As DataRow = o.SortData(b, reorderRight, rowComparerR)
			' During the merge this is indexed by sorted position. It holds the other side's
			' original row index for a match, or a negative group code when there is no match.
			Dim matchedLeft(sortedLeft.Length - 1) As Integer
			Dim matchedRight(sortedRight.Length - 1) As Integer

			Dim progCount As Integer = 1000
			Try
				' Merge walk over two ascending arrays: when the left row compares greater, the
				' current right row cannot meet a partner further on, and the reverse holds as
				' well.
				Do While posL < sortedLeft.Length And posR < sortedRight.Length
					comparisonResult = o.Compare(sortedLeft(posL), sortedRight(posR))
					If comparisonResult = 0 Then
						'match
						If Me.IgnoreDuplicates Then
							' The whole run of equal rows on each side is consumed at once. Left
							' rows at sorted 2..3 with original 7 and 4, matched to right sorted 5
							' with original 1, give matchedLeft 1,1 and matchedRight 4, and posL
							' moves to 4.
							Dim nextL As Integer = ConsumeDuplicates(posL, rowComparerL, sortedLeft, reorderLeft, firstDupL)
							Dim nextR As Integer = ConsumeDuplicates(posR, rowComparerR, sortedRight, reorderRight, firstDupR)
							SetArray(matchedLeft, posL, nextL - 1, firstDupR)
							SetArray(matchedRight, posR, nextR - 1, firstDupL)
							matchCount += nextL - posL
							matchCountR += nextR - posR
							posL = nextL
							posR = nextR
						Else
							matchedLeft(posL) = reorderRight(posR)
							matchedRight(posR) = reorderLeft(posL)
							posL += 1
							posR += 1
							matchCount += 1
							matchCountR += 1
						End If
					ElseIf comparisonResult > 0 Then
						'no match, right is extra
						If Me.IgnoreDuplicates Then
							Dim nextR As Integer = ConsumeDuplicates(posR, rowComparerR, sortedRight)
							SetArray(matchedRight, posR, nextR - 1, negativeMatch)
							notMatchCountR += nextR - posR
							posR = nextR
						Else
							matchedRight(posR) = negativeMatch
							posR += 1
							notMatchCountR += 1
						End If
						' Each unmatched row, or each duplicate run under IgnoreDuplicates, gets
						' its own code. The codes -1, -2, -3 and so on come from one sequence
						' shared by both sides, so no group spans both sides.
						negativeMatch -= 1
					Else
						'no match left is extra
						If Me.IgnoreDuplicates Then
							Dim nextL As Integer = ConsumeDuplicates(posL, rowComparerL, sortedLeft)
							SetArray(matchedLeft, posL, nextL - 1, negativeMatch)
							notMatchCount += nextL - posL
							posL = nextL
						Else
							matchedLeft(posL) = negativeMatch
							posL += 1
							notMatchCount += 1
						End If
						negativeMatch -= 1
					End If
					'update progress
					Me._progress.LeftProgress = posL
					Me._progress.RightProgress = posR
					progCount -= 1
					' Counts are pushed to Progress only every 1000 steps, while the positions are
					' updated on every step.
					If progCount <= 0 Then
						updateProgress(posL, posR, matchCount, matchCountR, notMatchCount, notMatchCountR)
						progCount = 1000
					End If
				Loop
			Catch ex As Exception
				TraceLog.Log(ex)
				Throw ex
			End Try

			'cleanup remaining not consumed data
			While posL < sortedLeft.Length
				' Once one side is used up, every row left on the other side is unmatched and
				' takes codes from the same sequence.
				matchedLeft(posL) = negativeMatch
				If Me.IgnoreDuplicates Then
					Dim nextL As Integer = ConsumeDuplicates(posL, rowComparerL, sortedLeft)
					SetArray(matchedLeft, posL, nextL - 1, negativeMatch)
					notMatchCount += nextL - posL
					posL = nextL
				Else
					matchedLeft(posL) = negativeMatch
					posL += 1
					notMatchCount += 1
				End If
				negativeMatch -= 1

			End While
			While posR < sortedRight.Length
				If Me.IgnoreDuplicates Then
					Dim nextR As Integer = ConsumeDuplicates(posR, rowComparerR, sortedRight)
					SetArray(matchedRight, posR, nextR - 1, negativeMatch)
					notMatchCountR += nextR - posR
					posR = nextR
				Else
					matchedRight(posR) = negativeMatch
					posR += 1
					notMatchCountR += 1
				End If
				negativeMatch -= 1
			End While
			' These are the final counts, which PersistResultSets and the inner properties rely
			' on.
			updateProgress(posL, posR, matchCount, matchCountR, notMatchCount, notMatchCountR)

			' Sorting the original indexes back to 0..n-1 carries the match entries with them, so
			' matchedLeft(i) now belongs to original left row i.
			Array.Sort(Of Integer, Integer)(reorderLeft, matchedLeft)
			Array.Sort(Of Integer, Integer)(reorderRight, matchedRight)

			'now build the matches
			Dim kinCount As Integer = -negativeMatch - 1
			Dim nonMatchSourceFirstRow(kinCount - 1) As Integer
			SetArray(nonMatchSourceFirstRow, 0, nonMatchSourceFirstRow.Length - 1, Int32.MaxValue)
			' Because each group lies on one side only, both sides can fill the same array. It
			' ends up holding the lowest original row index of each group.
			PopulateFirstSourceRowForOuterKin(matchedLeft, nonMatchSourceFirstRow)
			PopulateFirstSourceRowForOuterKin(matchedRight, nonMatchSourceFirstRow)
			Dim firstOuterRowForKin(kinCount - 1) As Integer
			SetArray(firstOuterRowForKin, 0, firstOuterRowForKin.Length - 1, Int32.MaxValue)
			' Each outer array has one entry per unmatched row rather than per group, because the
			' counts add whole run lengths. Its order matches the order in which BuildResultSet
			' imports unmatched rows.
			Dim leftOuter() As Integer = GenerateOuter(notMatchCount, matchedLeft, nonMatchSourceFirstRow, firstOuterRowForKin)
			Dim rightOuter() As Integer = GenerateOuter(notMatchCountR, matchedRight, nonMatchSourceFirstRow, firstOuterRowForKin)
			' Each group code is rewritten to -(p+1), where p is the outer position of the group's
			' first row; a group whose first row is outer row 5 becomes -6.
			PointSourceOuterAtFirstRow(matchedLeft, firstOuterRowForKin)
			PointSourceOuterAtFirstRow(matchedRight, firstOuterRowForKin)
			'output results
			Me.ResultLeft = matchedLeft
			Me.ResultRight = matchedRight
			' Cleared so that the inner arrays are rebuilt from the new match arrays.
			Me._resultLeftInner = Nothing
			Me._resultRightInner = Nothing
			Me.ResultLeftOuter = leftOuter
			Me.ResultRightOuter = rightOuter

		Catch ex As Exception
			TraceLog.Log(ex)
			Throw ex
		Finally
			' ExecutionEnd is set even when the run fails.
			Me._progress.ExecutionEnd = Now
		End Try
	End Sub

	''' <summary>
	''' Maps the counters onto ResultSet indexes: unmatched left to Left, matched left to LeftInner,
	''' matched right to RightInner and unmatched right to Right.
	''' </summary>
	Private Sub updateProgress(ByVal leftIndex As Integer, ByVal rightIndex As Integer, ByVal liCount As Integer, ByVal riCount As Integer, ByVal loCount As Integer, ByVal roCount As Integer)
		Me._progress.LeftProgress = leftIndex
		Me._progress.RightProgress = rightIndex
		Me._progress.ResultCount(0) = loCount
		Me._progress.ResultCount(1) = liCount
		Me._progress.ResultCount(3) = roCount
		Me._progress.ResultCount(2) = riCount

	End Sub
	''' <summary>
	''' Fills from startPos through endPos inclusive; when endPos is below startPos, nothing is
	''' written.
	''' </summary>
	Public Sub SetArray(ByVal arr() As Integer, ByVal startPos As Integer, ByVal endPos As Integer, ByVal value As Integer)
		For t As Integer = startPos To endPos
			arr(t) = value
		Next
	End Sub
	''' <summary>
	''' Keeps, for each group index, the smallest row index x that carries that group's code.
	''' </summary>
	Private Sub PopulateFirstSourceRowForOuterKin(ByVal sourceMatches() As Integer, ByVal nonMatchSourceFirstRow() As Integer)
		For x As Integer = 0 To sourceMatches.Length - 1
			Dim z As Integer = sourceMatches(x)
			If z < 0 Then
				Dim kin As Integer = -z - 1
				If nonMatchSourceFirstRow(kin) > x Then
					nonMatchSourceFirstRow(kin) = x
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Walks the source rows in original order and gives each unmatched row the next outer slot. It
	''' also records, for each group, the lowest slot its rows took; firstOuterRowForKin can be
	''' shared between the two sides because no group spans both.
	''' </summary>
	Private Function GenerateOuter(ByVal outerCount As Integer, ByVal sourceMatches() As Integer, ByVal nonMatchSourceFirstRow() As Integer, ByVal firstOuterRowForKin() As Integer) As Integer()
		Dim res(outerCount - 1) As Integer
		Dim resCount As Integer
		For x As Integer = 0 To sourceMatches.Length - 1
			Dim val As Integer = sourceMatches(x)
			If val < 0 Then
				res(resCount) = nonMatchSourceFirstRow(-val - 1)
				If firstOuterRowForKin(-val - 1) > resCount Then
					firstOuterRowForKin(-val - 1) = resCount
				End If
				resCount += 1
			End If
		Next
		Return res

	End Function

	Private Sub PointSourceOuterAtFirstRow(ByVal sourceMatches() As Integer, ByVal firstOuterRowForKin() As Integer)
		For x As Integer = 0 To sourceMatches.Length - 1
			Dim orig As Integer = sourceMatches(x)
			If orig < 0 Then
				sourceMatches(x) = -(firstOuterRowForKin(-orig - 1) + 1)
			End If
		Next
	End Sub

	Private Function ConsumeDuplicates(ByVal startSpan As Integer, ByVal comp As DataRowSortComparer, ByVal rows() As DataRow, ByVal origPos() As Integer, ByRef firstDupOrigPos As Integer) As Integer
		'this routine finds the length of a span of rows trimmed on one end by the supplied rowComparer
		'not only does this method return the first non matching record, it also sets the firstDupOrigPos
		'to the LOWEST origPos found in that range and returns the index of the first unmatched record
		firstDupOrigPos = origPos(startSpan)
		Dim x As Integer = startSpan + 1
		' Only neighbouring rows are compared, so the rows must be sorted with equal rows
		' adjacent. If sorted positions 4 to 6 are equal with origPos 9, 2 and 5, and position 7
		' differs, the function returns 7 and sets firstDupOrigPos to 2.
		While x < rows.Length AndAlso comp.Compare(rows(x - 1), rows(x)) = 0
			firstDupOrigPos = Math.Min(firstDupOrigPos, origPos(x))
			x += 1
		End While
		Return x
	End Function

	Private Function ConsumeDuplicates(ByVal startSpan As Integer, ByVal comp As DataRowSortComparer, ByVal rows() As DataRow) As Integer
		'this routine finds the length of a span of rows trimmed on one end by the supplied rowComparer
		'and returns the index of the first unmatched record
		Dim x As Integer = startSpan + 1
		While x < rows.Length AndAlso comp.Compare(rows(x - 1), rows(x)) = 0
			x += 1
		End While
		Return x
	End Function

	''' <summary>
	''' Returns 0 to num-1, used as the original positions that SortData permutes.
	''' </summary>
	Private Function createNumberSeries(ByVal num As Integer) As Integer()
		Dim res(num - 1) As Integer
		For t As Integer = 0 To num - 1
			res(t) = t
		Next
		Return res
	End Function

	Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As System.Collections.Generic.List(Of RepositorySearchAttribute)
		MyBase.AddSearchTerms(l)
		Return l
	End Function


	''' <summary>
	''' Counts and positions for one run; ResultCount is indexed by ResultSet and written by
	''' updateProgress.
	''' </summary>
	Public Class DifferenceStatistics
		Public ExecutionStart As DateTime
		Public ExecutionEnd As DateTime

		Public LeftSourceRowCount As Integer
		Public RightSourceRowCount As Integer
		Public LeftProgress As Integer
		Public RightProgress As Integer
		Public ResultCount(3) As Integer
		Public Function ResultRowCount(ByVal res As ResultSet) As Integer
			Return ResultCount(CInt(res))
		End Function
		Public Function ResultSetText(ByVal res As ResultSet) As String

			Return CStr(ResultCount(CInt(res)))
		End Function

	End Class

	Public Property Progress() As DifferenceStatistics
		Get
			Return Me._progress
		End Get
		Set(ByVal Value As DifferenceStatistics)
			Me._progress = Value
		End Set
	End Property

	Public Overrides Function Clone() As Object
		' The comparisons and handles are copied so the copy can be rebound and run without
		' touching this object. Progress, the match arrays and RequiredResults start empty, with
		' RequiredResults all False.
		Dim ds As DatasetComparison = CType(MyBase.Clone(), DatasetComparison)
		ds.Comparisons = New ComparisonCollection(Me.Comparisons)
		ds.ResultHandles = CType(ds.ResultHandles.Clone(), RepositoryObjectHandle())
		ds.SourceLeft = CType(Me.SourceLeft.Clone(), RepositoryObjectHandle)
		ds.SourceRight = CType(Me.SourceRight.Clone(), RepositoryObjectHandle)
		ds.Progress = New DifferenceStatistics
		ds._compResults = Array.CreateInstance(GetType(Integer()), 4)
		ds.RequiredResults = Array.CreateInstance(GetType(Boolean), 4)
		Return ds
	End Function
	Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
		Try
			Dim ds As DatasetComparison = Me.Clone()
			' The clone's sources are swapped for the context's renamed handles before the run.
			' Afterwards the context learns which object, and which of the four result handles,
			' replace this object's own.
			ds.SourceLeft = context.CloneAndRenameClonedObjectHandle(ds.SourceLeft)
			ds.SourceRight = context.CloneAndRenameClonedObjectHandle(ds.SourceRight)
			ds.Execute()
			'register the clone with the current context
			context.AddClonedObject(Me, ds)
			For x As Integer = 0 To 3
				context.AddClonedObject(Me.ResultHandles(x), ds.ResultHandles(x))
			Next
			Return ds
		Catch ex As Exception
			TraceLog.Log(ex)
			Throw ex
		End Try

	End Function

End Class
