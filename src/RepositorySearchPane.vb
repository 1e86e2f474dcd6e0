''' <summary>
''' A search pane that builds a search string in SearchStringRichTextBox from typing, pasting,
''' dropping, link labels, history or calendar dates, then runs it by giving WorkbookFolderControl a
''' new folder generator. Every search goes through doSearch, which records the raw string in the
''' history list, optionally prefixes "me ", and wraps the string in DefaultSearchFolderGenerator.
''' That generator asks the repository for a search folder and renames it to
''' DefaultSearchResultFolderId, the same identifier EditColumnsLabel_Click passes when changing
''' display columns. Load must run before edits are parsed, since it creates _s. The pane should be
''' built with the Repository constructor, because the parameterless one leaves _rep as Nothing.
''' </summary>
Public Class RepositorySearchPane

	Private _s As SearchGenerator
	Private _rep As Repository
	''' <summary>
	''' Holds the start-plus-end text of the last date range that DateChanged acted on. It starts as
	''' today's date twice, so an early event whose start and end are both today's date is skipped.
	''' </summary>
	Private _MCN_SELCHANGE As String = Now.Date.ToString & Now.Date.ToString

	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub New(ByVal rep As Repository)
		' Runs InitializeComponent first, so the designer controls exist before the repository is
		' stored.
		Me.New()
		_rep = rep
	End Sub

	Private Sub RepositorySearchPane_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Mono's calendar draws its day names and numbers with a LineLimit format in cells one font
		' height tall, which a line of its font overflows by a pixel, so none showed. The Windows
		' control has no such field.
		Dim dayFormat As Reflection.FieldInfo = GetType(MonthCalendar).GetField("centered_format", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
		' The lookup returns Nothing where the control has no such field, and the fix is then
		' skipped.
		If dayFormat IsNot Nothing Then
			Dim f As StringFormat = CType(dayFormat.GetValue(SearchMonthCalendar), StringFormat)
			' Clears only the LineLimit bit and keeps the other flags. StringFormat is a class, so
			' this changes the instance the calendar draws with.
			f.FormatFlags = f.FormatFlags And Not StringFormatFlags.LineLimit
		End If

		Dim r As Rectangle = TopPanel.ClientRectangle
		' Grows the panel by exactly the shortfall, measured on client height. For example, a
		' client height of 150 and a calendar height of 162 adds 12.
		If (r.Height < SearchMonthCalendar.Height) Then
			TopPanel.Height += SearchMonthCalendar.Height - TopPanel.ClientRectangle.Height
		End If

		WorkbookFolderControl.Dock = DockStyle.Fill

		' Only LinkLabels placed directly in SearchesPanel are wired; labels nested deeper get no
		' handler.
		Me.installLinkHandlers()
		_s = New SearchGenerator(_rep, SearchStringRichTextBox)

		WorkbookFolderControl.StatusBarVisible = True
		Me.MainToolTip.SetToolTip(Me.EditColumnsLabel, "Change Display")

		Me.changeTitle(Me.SearchStringRichTextBox.Text)
		' Runs the designer's starting text as a first search, so results show as soon as the pane
		' loads.
		Me.doSearch()
	End Sub

	Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
		doSearch()
	End Sub


	Private Sub SearchStringRichTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchStringRichTextBox.TextChanged
		' The designer's starting text arrives before Load has made _s and before the pane sits on
		' a form; Load retitles for it.
		Try
			' If parsing throws, the title is left unchanged; errors, including the Nothing _s
			' before Load, are swallowed.
			_s.ParseSearchString()
			Me.changeTitle(Me.SearchStringRichTextBox.Text)
		Catch ex As Exception
		End Try
	End Sub

	Public Sub changeTitle(ByVal s As String)
		' Needs the pane to be hosted on a form; with no ParentForm this throws a
		' NullReferenceException.
		Me.ParentForm.Text = "Search: " & s
	End Sub

	Private Sub SearchStringRichTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchStringRichTextBox.KeyDown
		If e.Control Then
			If e.KeyCode = Keys.V Then
				' Marking Ctrl+V handled stops the rich text box from pasting on its own; the
				' clipboard goes through the same path as a drop and replaces the whole text.
				e.Handled = True
				PasteSearchFromDataObject(Clipboard.GetDataObject)
			End If
		ElseIf e.KeyCode = Keys.Return Then
			doSearch()
		End If
	End Sub

	Private Sub SearchTextDragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles SearchStringRichTextBox.DragEnter
		' Only text or repository handles get the Copy effect; anything else leaves the effect as
		' None, so the drop is refused.
		If e.Data.GetDataPresent(DataFormats.Text) OrElse e.Data.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
			e.Effect = DragDropEffects.Copy
		End If
	End Sub

	Private Sub SearchTextDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles SearchStringRichTextBox.DragDrop
		If e.Data.GetDataPresent(DataFormats.Text) Then
			e.Effect = DragDropEffects.Copy
		ElseIf e.Data.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
			e.Effect = DragDropEffects.Copy
		End If
		PasteSearchFromDataObject(e.Data)
	End Sub

	Private Sub PasteSearchFromDataObject(ByVal dobj As IDataObject)
		Try
			' Repository handles are checked before text, so a drag carrying both fills in
			' attributes rather than text.
			If dobj.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
				Dim roh As RepositoryObjectHandleCollection = CType(dobj.GetData(GetType(RepositoryObjectHandleCollection)), RepositoryObjectHandleCollection)
				' Only a single dropped object fills in the text; zero or several objects leave
				' the text as it was.
				If roh.Count = 1 Then
					Dim dt As DataTable = _rep.GetObjectAttributes(roh.Item(0).Identifier)
					Dim sb As New System.Text.StringBuilder
					' Each attribute row becomes a quoted name = value term, with spaces in the
					' name turned into underscores. For example, a row ("File Name", "a.txt") adds
					' "File_Name" = "a.txt" followed by a space.
					For Each dr As DataRow In dt.Rows
						sb.Append("""")
						sb.Append(CStr(dr(0)).Replace(" ", "_"))
						sb.Append("""")
						sb.Append(" = ")
						sb.Append("""")
						sb.Append(CStr(dr(1)))
						sb.Append(""" ")
					Next
					SearchStringRichTextBox.Text = sb.ToString
				End If
			ElseIf dobj.GetDataPresent(DataFormats.Text) Then
				SearchStringRichTextBox.Text = CStr(dobj.GetData(DataFormats.Text))
			End If
		Catch e As Exception
		End Try
	End Sub

	Private Sub doSearch()
		Dim ss As String = SearchStringRichTextBox.Text
		' History gets the string as typed, before the optional "me " prefix is added.
		addSearchToHistory(ss)
		If SearchAssumeMeCheckBox.Checked Then
			ss = "me " & ss
		End If
		' Each run builds a new generator; the control draws its results from that generator's
		' Generate.
		Dim searcher As New DefaultSearchFolderGenerator(_rep, ss)
		WorkbookFolderControl.FolderGenerator = searcher
	End Sub

	Private Sub installLinkHandlers()
		For Each c As Control In SearchesPanel.Controls
			If TypeOf c Is LinkLabel Then
				Dim ll As LinkLabel = CType(c, LinkLabel)
				AddHandler ll.LinkClicked, AddressOf SearchLinkLabel_LinkClicked
			End If
		Next
	End Sub

	Private Sub SearchLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
		Try
			' The link's visible text is itself the search string.
			SearchStringRichTextBox.Text = CType(sender, LinkLabel).Text
			doSearch()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub SearchMonthCalendar_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles SearchMonthCalendar.DateChanged

		Try
			Dim curMcn As String = e.Start.ToString & e.End.ToString
			' Picking "this month" or "this week" raises the event twice with the same range;
			' comparing keys runs only the first.
			If curMcn <> _MCN_SELCHANGE Then
				' ARGGGGGG, picking date ranges in "this month" and "this week" raise this event twice for "some" reason,
				' so lets try this trick of holding theh curMcn until it changes, to avoid duped events
				_MCN_SELCHANGE = curMcn
				' A single day gives a "Modified ~" term, while a range gives a pair of >= and <=
				' terms, each dated as yyyy-MM-dd.
				If SearchMonthCalendar.SelectionRange.End = SearchMonthCalendar.SelectionRange.Start Then
					Me.SearchStringRichTextBox.Text = "Modified ~ """ & Format(SearchMonthCalendar.SelectionStart, "yyyy-MM-dd") & """"
				Else
					Me.SearchStringRichTextBox.Text = "Modified >= """ & Format(SearchMonthCalendar.SelectionStart, "yyyy-MM-dd") & """ Modified <= """ & Format(SearchMonthCalendar.SelectionEnd, "yyyy-MM-dd") & """"
				End If
				Me.doSearch()
			End If
		Catch ex As Exception
		End Try

	End Sub

	Private Sub EditColumnsLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditColumnsLabel.Click
		Try
			' Uses the same identifier DefaultSearchFolderGenerator gives every result folder, so
			' column changes apply to search results.
			WorkbookFolderControl.ChangeDisplayColumns(DefaultSearchResultFolderId)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub addSearchToHistory(ByVal search As String)
		Try
			' Walks backwards so RemoveAt does not shift items that are still to be checked; every
			' duplicate is removed before the string goes to the top.
			For i As Integer = HistoryListBox.Items.Count - 1 To 0 Step -1
				If search = CStr(HistoryListBox.Items(i)) Then
					HistoryListBox.Items.RemoveAt(i)
				End If
			Next
			HistoryListBox.Items.Insert(0, search)
			' Passes the HistoryMaxEntires limit of 30 to ListBoxHelper.TrimItems.
			ListBoxHelper.TrimItems(HistoryListBox, HistoryMaxEntires)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub HistoryListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HistoryListBox.SelectedIndexChanged
		Try
			If HistoryListBox.SelectedItem IsNot Nothing Then
				' A single click only fills in the text; a double click also runs the search.
				SearchStringRichTextBox.Text = CStr(HistoryListBox.SelectedItem)
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub HistoryListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HistoryListBox.DoubleClick
		Try
			SearchStringRichTextBox.Text = CStr(HistoryListBox.SelectedItem)
			doSearch()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Builds the folder straight from the repository's search, sorted by default on the Modified
	''' key term.
	''' </summary>
	Private Class SearchFolderGenerator
		Implements IRepositoryFolderGenerator
		Protected _rep As Repository
		Protected _searchString As String

		Public Sub New(ByVal rep As Repository, ByVal searchString As String)
			_rep = rep
			_searchString = searchString
		End Sub

		Public Overridable Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
			Dim rf As RepositoryFolder

			rf = _rep.CreateFolderForSearch(_searchString)

			Return rf
		End Function

		Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
			Get
				Return _rep
			End Get
		End Property

		Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
			Get
				Return New RepositoryFolderDisplayColumnSortOrderCollection(New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Modified.ToString))
			End Get
		End Property

		Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
			Get
				Return RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
			End Get
		End Property

	End Class

	''' <summary>
	''' Delegates to SearchFolderGenerator and changes only the identifier of the folder it returns.
	''' </summary>
	Private Class DefaultSearchFolderGenerator
		Implements IRepositoryFolderGenerator
		Private _searcher As SearchFolderGenerator

		Public Sub New(ByVal rep As Repository, ByVal searchString As String)
			_searcher = New SearchFolderGenerator(rep, searchString)
		End Sub

		Public Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
			Dim rf As RepositoryFolder = _searcher.Generate
			' Overwriting the identifier makes every search result share one folder id, which is
			' what EditColumnsLabel_Click relies on.
			rf.Identifier = DefaultSearchResultFolderId
			Return rf
		End Function

		Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
			Get
				Return _searcher.Repository
			End Get
		End Property

		Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
			Get
				Return New RepositoryFolderDisplayColumnSortOrderCollection(New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Modified.ToString))
			End Get
		End Property

		Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
			Get
				Return RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
			End Get
		End Property

	End Class

	Public Const DefaultSearchResultFolderId As String = "DefaultSearchPanel"
	Public Const HistoryMaxEntires As Integer = 30

End Class
