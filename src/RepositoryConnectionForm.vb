''' <summary>
''' Lets the user pick or create a repository, and hands it back through the Repository property
''' with DialogResult OK, or Nothing with Cancel. On load it fills the recent list from
''' RepositoryMostRecentConnections and switches to the New tab when that list is empty. Each
''' successful path ends in saveAndClose: opening a recent entry, choosing or creating a standard
''' file, or finishing a DataSourceConfigurationForm. Configuration forms are shown without blocking
''' and report back through their Closed event, so their result arrives after the button handler has
''' already returned.
''' </summary>
Public Class RepositoryConnectionForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#End Region

    Public Enum OpeningTab
        Recent
        Existing
        [New]
        Export
    End Enum

    ''' <summary>
    ''' Stays Nothing until saveAndClose sets it, and cancelAndClose resets it to Nothing, so
    ''' callers read it only after the dialog has closed.
    ''' </summary>
    Private _rep As Repository
    Public Property Repository() As Repository
        Get
            Return _rep
        End Get
        Set(ByVal Value As Repository)
            _rep = Value
        End Set
    End Property

    Private Sub RepositoryConnectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs after the constructor, so an empty recent list overrides any tab chosen
        ' through New(openingTab). A failure while reading the list also counts as zero, because
        ' populateConnections returns 0 on any exception.
        If populateConnections() = 0 Then
            changeTab(OpeningTab.[New])
        Else
            ' Enabled here because populateConnections has already selected the first recent
            ' entry.
            OpenConnectionButton.Enabled = True
        End If
        ' Enterprise connections have not yet been implemented, so I'm disabling the buttons.
        ' When they are implemented, enable them by deleting these lines.
        EnterpriseOracleRadioButton.Enabled = False
        EnterpriseSqlServerRadioButton.Enabled = False
        CreateOracleRadioButton.Enabled = False
        CreateSqlServerRadioButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Chooses the starting tab before the form is shown. Load can still replace that choice with
    ''' the New tab.
    ''' </summary>
    Public Sub New(ByVal openingTab As OpeningTab)
        Me.New()

        changeTab(openingTab)
    End Sub

    Private Sub changeTab(ByVal t As OpeningTab)
        Select Case t
            Case OpeningTab.Existing
                Me.RecentTabControl.SelectedTab = Me.ExistingTabPage
            Case OpeningTab.Recent
                Me.RecentTabControl.SelectedTab = Me.RecentTabPage
            Case OpeningTab.[New]
                Me.RecentTabControl.SelectedTab = Me.NewTabPage
            ' Export uses the same recent list as Recent and differs only in the window title.
            Case OpeningTab.Export
                Me.RecentTabControl.SelectedTab = Me.RecentTabPage
                Me.Text = "Export to"
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the recent list from scratch and returns how many entries it shows. Each item's Tag
    ''' holds its DataSource, which OpenConnection and the Delete key handler read back. The first
    ''' item is selected and the list is focused, so pressing Enter opens it straight away.
    ''' </summary>
    Private Function populateConnections() As Integer
        Try
            Dim connections As Collections.IList = RepositoryMostRecentConnections.Connections

            Me.ConnectionsMRUListView.Items.Clear()
            Me.ConnectionsMRUListView.Columns.Clear()
            Me.ConnectionsMRUListView.Columns.Add("Recent Repositories", -1, HorizontalAlignment.Left)

            For Each source As DataSource In connections
                Dim newConnection As New ListViewItem(source.ToString)
                newConnection.Tag = source
                newConnection.ImageIndex = 0
                Me.ConnectionsMRUListView.Items.Add(newConnection)
            Next

            ListViewHelper.SetColumnWidths(Me.ConnectionsMRUListView)
            If Me.ConnectionsMRUListView.Items.Count > 0 Then
                Me.ConnectionsMRUListView.Items(0).Selected = True
                Me.ConnectionsMRUListView.Select()
            End If
            Return Me.ConnectionsMRUListView.Items.Count()
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Sub NewConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewConnectionButton.Click
        Try
            ' Any exception is swallowed here, because both connect methods already report their
            ' own failures.
            If StandardRadioButton.Checked Then
                connectNewStandardRep()
            Else
                connectNewEnterpriseRep()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the data source to the front of the recent list before publishing the repository and
    ''' closing with OK.
    ''' </summary>
    Private Sub saveAndClose(ByVal rep As Repository)
        RepositoryMostRecentConnections.MakeMostMRU(rep.DataSource)
        Repository = rep
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancelAndClose()
        Repository = Nothing
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub connectNewStandardRep()
        Try
            Dim rep As Repository = Nothing
            ' If the user cancels the file dialog, rep stays Nothing and the form remains open.
            If OpenStandardRepFileDialog.ShowDialog(Me) = DialogResult.OK Then
                Try
                    rep = StandardRepositoryFactory.OpenRepository(OpenStandardRepFileDialog.FileName)
                Catch ex As Exception
                    TraceLog.Log(ex)
                    ' Rethrowing for a file that exists sends its real open error to the outer
                    ' handler. Only a missing file leads to the offer to create it.
                    If System.IO.File.Exists(OpenStandardRepFileDialog.FileName) Then Throw
                    If MessageBoxes.RepositoryNotExistCreateYN = vbYes Then
                        rep = New StandardRepositoryFactory(OpenStandardRepFileDialog.FileName).CreateRepository
                    End If
                End Try
            End If
            If rep IsNot Nothing Then
                saveAndClose(rep)
            End If
        Catch ex As Exception
            MessageBoxes.UnableToConnectToRepository(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the configuration form without blocking, so the repository is built later in
    ''' newRepositoryConnectionComplete. If neither enterprise option is checked, the method returns
    ''' without doing anything.
    ''' </summary>
    Private Sub connectNewEnterpriseRep()
        Try
            Dim ds As DataSource
            If EnterpriseOracleRadioButton.Checked Then
                ds = OracleRepositoryBuilder.NewDataSource
            ElseIf EnterpriseSqlServerRadioButton.Checked Then
                ds = New SqlServerDataSource
            Else
                Return
            End If
            Dim dataSourceForm As DataSourceConfigurationForm = New DataSourceConfigurationForm(ds)

            dataSourceForm.CloseAsDialog = True
            AddHandler dataSourceForm.Closed, AddressOf Me.newRepositoryConnectionComplete
            dataSourceForm.Show()
        Catch ex As Exception
            MessageBoxes.UnableToConnectToRepository(ex)
        End Try
    End Sub

    Private Sub newRepositoryConnectionComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The sender is the configuration form that just closed. Its DialogResult decides
            ' whether a repository is built.
            With CType(sender, DataSourceConfigurationForm)
                If .DialogResult = DialogResult.OK Then
                    Dim rep As New Repository(.DataSource())
                    ' VerifyStructure runs before saveAndClose, so a failed check shows a message
                    ' and leaves this dialog open.
                    rep.VerifyStructure()
                    saveAndClose(rep)
                End If
            End With
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBoxes.UnableToConnectToRepository(ex)
        End Try
    End Sub

    Private Sub ConnectionsMRUListView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectionsMRUListView.DoubleClick
        OpenConnection()
    End Sub

    Private Sub OpenConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenConnectionButton.Click
        OpenConnection()
    End Sub

    Private Sub OpenConnection()
        ' A PasswordChallengeCancelledException is ignored without a message, so cancelling a
        ' password prompt simply leaves the dialog open. Every other error is logged and reported.
        Try
            Dim src As DataSource = CType(ConnectionsMRUListView.SelectedItems(0).Tag, DataSource)
            If src IsNot Nothing Then
                Dim rep As New Repository(src)
                rep.VerifyStructure()
                saveAndClose(rep)
            End If
        Catch ex As PasswordChallengeCancelledException
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBoxes.UnableToConnectToRepository(ex)
        End Try
    End Sub

    Private Sub ConnectionsMRUListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectionsMRUListView.SelectedIndexChanged
        ' Keeps the Open button usable only while a recent entry is selected.
        OpenConnectionButton.Enabled = ConnectionsMRUListView.SelectedItems.Count > 0
    End Sub

    Private Sub ConnectionsMRUListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConnectionsMRUListView.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                ' The selection is copied first, because removing items from the list view also
                ' changes SelectedItems during the loop. Each removed entry is also dropped from
                ' the stored recent list through its Tag.
                Dim selectedItems As New ArrayList(Me.ConnectionsMRUListView.SelectedItems)
                For Each item As Windows.Forms.ListViewItem In selectedItems
                    RepositoryMostRecentConnections.Connections.Remove(item.Tag)
                    Me.ConnectionsMRUListView.Items.Remove(item)
                Next
            ElseIf e.KeyCode = Keys.Enter Then
                OpenConnection()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' All three tab Cancel buttons share this handler and clear Repository before closing.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton2.Click, CancelButton1.Click, CancelButton3.Click
        cancelAndClose()
    End Sub

    Private Sub CreateNewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewButton.Click
        Try
            ' Each option is checked separately, and whichever radio buttons are checked have
            ' their create method run in turn.
            If CreateStandardRadioButton.Checked Then
                createStandardRepository()
            End If
            If CreateSqlServerRadioButton.Checked Then
                createEnterpriseRepository(New SqlServerDataSource)
            End If
            If CreateOracleRadioButton.Checked Then
                createEnterpriseRepository(OracleRepositoryBuilder.NewDataSource)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton3.Click
        cancelAndClose()
    End Sub

    Private Sub createStandardRepository()
        Try
            If CreateStandardRepFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Creates a new standard repository at the chosen path and closes at once. Any
                ' failure is logged and reported as a creation error.
                Dim rep As Repository = New StandardRepositoryFactory(CreateStandardRepFileDialog.FileName).CreateRepository
                saveAndClose(rep)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBoxes.UnableToCreateRepository(ex)
        End Try
    End Sub

    Private Sub createEnterpriseRepository(ByVal ds As DataSource)
        Try
            ' The description is built from the type's display name. For example, a display name
            ' "X" gives "New X Repository".
            ds.Description = "New " & ds.DataSourceTypeDisplayName & " Repository"
            Dim dsForm As Form
            dsForm = New DataSourceConfigurationForm(ds)
            CType(dsForm, DataSourceConfigurationForm).CloseAsDialog = True
            ' The configuration form shares this form's MDI parent. Its result is handled in
            ' newEnterpriseRepositoryFinished.
            dsForm.MdiParent = Me.MdiParent
            AddHandler dsForm.Closed, AddressOf newEnterpriseRepositoryFinished
            dsForm.Show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub newEnterpriseRepositoryFinished(ByVal sender As Object, ByVal e As System.EventArgs)
        With CType(sender, DataSourceConfigurationForm)
            If .DialogResult = DialogResult.OK Then
                Try
                    Dim rep As Repository
                    ' The builder is chosen by the data source's runtime type. Any other type
                    ' throws, and the catch below logs and reports it.
                    If TypeOf .DataSource Is SqlServerDataSource Then
                        rep = New SqlServerRepositoryBuilder(.DataSource).CreateRepository
                    ElseIf TypeOf .DataSource Is OracleDataSource Then
                        rep = New OracleRepositoryBuilder(.DataSource).CreateRepository
                    Else
                        Throw New Exception("Unknown data source type")
                    End If
                    saveAndClose(rep)
                Catch ex As Exception
                    TraceLog.Log(ex)
                    MessageBoxes.UnableToConnectToRepository(ex)
                End Try
            End If
        End With
    End Sub

End Class
