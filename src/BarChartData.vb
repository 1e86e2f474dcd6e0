' Turns a raw table whose fields are named Column1 to Column5 into a new table with named chart
' columns, one output row per input row, in the same order. Assigning DataSource merges the table
' into a new CitrusDataSet and fills the colors array. The parameterless GetData and GetData1 read
' the first table of that set, so DataSource must be assigned before they are called.
' GetData(dtRawData) works only on its argument.
Imports C1.Win.C1Chart

Public Class BarChartData

#Region " Member Variables "
	Private strSeriesLabel As String
	Private strArgumentLabel As String
	Private intOldCount As Integer = 0
	Private dsChartData As CitrusDataSet
	''' <summary>
	''' Six entries, indexes 0 to 5, each filled by FillColors from a chart library Styles value.
	''' </summary>
	Private colors(5) As System.Drawing.Color
#End Region

#Region " Constructor "
	Public Sub New()

	End Sub 'New
#End Region

#Region " Methods"

	Public WriteOnly Property DataSource() As DataTable
		Set(ByVal Value As DataTable)
			' A fresh set is created on every assignment, so rows from an earlier source are not
			' kept.
			dsChartData = New CitrusDataSet
			dsChartData.Merge(Value)
			dsChartData.AcceptChanges()
			FillColors()
		End Set

	End Property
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


			dt.Columns.Add(New DataColumn("Id"))
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))
			' The column is typed Single, so Column4 values are converted on assignment, and a
			' value that cannot convert raises an error.
			dt.Columns.Add(New DataColumn("Value", GetType(Single)))
			dt.Columns.Add(New DataColumn("Month"))

			Dim intLastSNo As Integer = 0
			Do While i < (dsChartData.Tables(0).Rows.Count)
				Dim row As DataRow
				Dim index As Integer

				' -- start a new row
				row = dt.NewRow
				row("Id") = dsChartData.Tables(0).Rows(i)("Column1")

				' CStr fails on a DBNull field, and since the Catch sits outside the loop, that
				' ends the loop early.
				row("SeriesLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column2"))
				row("ArgumentLabel") = CStr(dsChartData.Tables(0).Rows(i)("Column3"))
				row("Value") = dsChartData.Tables(0).Rows(i)("Column4")
				row("Month") = dsChartData.Tables(0).Rows(i)("Column5")
				dt.Rows.Add(row)
				i += 1
			Loop
			dt.AcceptChanges()
		Catch

		End Try
		' Any error is swallowed, including the one raised when DataSource was never set. The
		' caller then gets the columns plus whatever rows were added before the error.
		Return dt
	End Function
	Public Overridable Function GetData(ByVal dtRawData As DataTable) As DataTable
		Dim dt As New DataTable
		Dim i As Integer = 0
		Dim dsChartData As DataSet
		Try


			dsChartData = New DataSet
			' Copy leaves dtRawData itself unchanged. The local dsChartData hides the field, so
			' DataSource plays no part in this overload.
			dsChartData.Tables.Add(dtRawData.Copy)
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))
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

		End Try
		Return dt
	End Function
	''' <summary>
	''' Builds the same five columns and the same rows as the parameterless GetData.
	''' </summary>
	Public Overridable Function GetData1() As DataTable
		Dim dt As New DataTable
		Dim i As Integer = 0
		Try


			dt.Columns.Add(New DataColumn("Id"))
			dt.Columns.Add(New DataColumn("SeriesLabel"))
			dt.Columns.Add(New DataColumn("ArgumentLabel"))
			dt.Columns.Add(New DataColumn("Value", GetType(Single)))
			dt.Columns.Add(New DataColumn("Month"))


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

		End Try
		Return dt
	End Function
#End Region

End Class
