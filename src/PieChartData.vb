' Builds pie chart tables from a raw table whose fields are named Column1 to Column5, one output
' row per input row, in order. The DataSource setter stores a merged set, and the parameterless
' GetData and GetData1 read its first table. GetData(dtRawData) copies its argument instead, and
' also tags each row with a color and a style name chosen by the row's position. Errors are
' rethrown, except that the parameterless methods return the bare column set when DataSource was
' never assigned.
Imports C1.Win.C1Chart
Public Class PieChartData

#Region " Member Variables "
	Private strSeriesLabel As String
	Private strArgumentLabel As String
	Private intOldCount As Integer = 0
	Private dsChartData As CitrusDataSet
	Private colors(5) As System.Drawing.Color
#End Region

#Region " Constructor "
	Public Sub New()

	End Sub 'New
#End Region

#Region " Methods"

	Public WriteOnly Property DataSource() As DataTable
		Set(ByVal Value As DataTable)
			' Each assignment starts a new set, and the colors array is not filled here.
			dsChartData = New CitrusDataSet
			dsChartData.Merge(Value)
			dsChartData.AcceptChanges()
		End Set

	End Property
	''' <summary>
	''' Maps indexes 0 to 5 of colors to Styles values. The DataSource setter does not call it.
	''' </summary>
	Private Sub FillColors()
		colors(0) = C1.Win.C1Chart.Styles.Default.Color
		colors(1) = C1.Win.C1Chart.Styles.Blue.Color
		colors(2) = C1.Win.C1Chart.Styles.Red.Color

		colors(3) = C1.Win.C1Chart.Styles.Green.Color
		colors(4) = C1.Win.C1Chart.Styles.Yellow.Color
		colors(5) = C1.Win.C1Chart.Styles.NoBorder.Color
	End Sub
	Public Overridable Function GetData() As DataTable

		Dim dt As New DataTable
		Dim i As Integer = 0
		Try
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))

			' The column is typed Single, so each Column4 value must convert to a number.
			dt.Columns.Add(New DataColumn("Value", GetType(Single)))



			Do While i < (dsChartData.Tables(0).Rows.Count)
				Dim row As DataRow
				Dim index As Integer

				' -- start a new row
				row = dt.NewRow
				row("SeriesLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column2"))
				row("ArgumentLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column3"))

				row("Value") = dsChartData.Tables(0).Rows(i)("Column4")
				dt.Rows.Add(row)
				i += 1
			Loop
			dt.AcceptChanges()
		Catch
			' The error is swallowed only when the field is Nothing, meaning DataSource was never
			' set, and the empty column set is returned. Every other failure propagates to the
			' caller.
			If dsChartData IsNot Nothing Then Throw

		End Try
		Return dt
	End Function
	Public Overridable Function GetData(ByVal dtRawData As DataTable) As DataTable

		Dim dt As New DataTable
		Dim i As Integer = 0
		Dim dsChartData As DataSet
		Dim count As Integer
		Try

			dsChartData = New DataSet
			' Works on a copy of the argument, held in a local set that hides the field.
			dsChartData.Tables.Add(dtRawData.Copy)
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))
			dt.Columns.Add(New DataColumn("Value", GetType(Single)))
			dt.Columns.Add(New DataColumn("Color1"))
			dt.Columns.Add(New DataColumn("ChartStyle"))

			Do While i < (dsChartData.Tables(0).Rows.Count)
				Dim row As DataRow
				Dim index As Integer

				' -- start a new row
				row = dt.NewRow
				row("SeriesLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column2"))
				row("ArgumentLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column3"))
				row("Value") = dsChartData.Tables(0).Rows(i)("Column4")
				count = dt.Rows.Count
				' dt.Rows.Count equals the position of the row being built, because the row is
				' added only after this test. With four input rows, the colors run Default, Blue,
				' Red, Default.
				If dt.Rows.Count = 0 Then
					row("Color1") = Styles.Default.Color
					row("ChartStyle") = Styles.Default.ToString
				ElseIf dt.Rows.Count = 1 Then
					row("Color1") = Styles.Blue.Color
					row("ChartStyle") = Styles.Blue.ToString
				ElseIf dt.Rows.Count = 2 Then
					row("Color1") = Styles.Red.Color
					row("ChartStyle") = Styles.Red.ToString
				Else
					row("Color1") = Styles.Default.Color
					row("ChartStyle") = Styles.Default.ToString
				End If
				dt.Rows.Add(row)
				i += 1
			Loop
			dt.AcceptChanges()
		Catch
			' Every failure here propagates, including a Nothing argument or a DBNull text field
			' rejected by CStr.
			Throw

		End Try
		Return dt
	End Function
	Public Overridable Function GetData1() As DataTable

		Dim dt As New DataTable
		Dim i As Integer = 0
		Try
			dt.Columns.Add(New DataColumn("Id"))
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))
			dt.Columns.Add(New DataColumn("Value", GetType(Single)))
			dt.Columns.Add(New DataColumn("Month"))
			' No step in the loop writes Color, so it stays DBNull in every row.
			dt.Columns.Add(New DataColumn("Color"))


			Do While i < (dsChartData.Tables(0).Rows.Count)
				Dim row As DataRow
				Dim index As Integer

				' -- start a new row
				row = dt.NewRow
				row("Id") = dsChartData.Tables(0).Rows(i)("Column1")
				row("SeriesLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column2"))
				row("ArgumentLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column3"))

				row("Value") = dsChartData.Tables(0).Rows(i)("Column4")
				row("Month") = dsChartData.Tables(0).Rows(i)("Column5")
				dt.Rows.Add(row)
				i += 1
			Loop
			dt.AcceptChanges()
		Catch
			' Same rule as in GetData: the error is swallowed only while DataSource has never been
			' assigned.
			If dsChartData IsNot Nothing Then Throw

		End Try
		Return dt
	End Function
#End Region

End Class
