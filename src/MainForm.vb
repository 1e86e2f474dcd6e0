' Hosts the application's MDI main window. On load it sets up the toolstrip renderer, the trace
' level, global exception logging and settings, warms up repository construction and installs
' password prompters. Once shown, it opens a repository from the command line or the connection
' dialog, and closes itself if none is connected. Connecting verifies the repository, makes it the
' default, then opens the start windows and restores saved layout and session encryption.
' Single-instance child windows are kept in fields that their Closing handlers reset, usually
' after saving a layout memento. Disconnecting closes every child, saves visual settings and
' releases the data source before another repository is connected.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.ComponentModel

Public Class MainForm

    ''' <summary>
    ''' Key under which the All Data Sources window's layout memento is stored. BrowseDataSources
    ''' reads it and DataSourceForm_Closing writes it, so both must use this same string for the
    ''' layout to carry across sessions.
    ''' </summary>
    Public Const AllDataSourcesMementoIdentifier As String = "MAIN\AllDataSources"

    Private _daf As DataAccessFactory
    ''' <summary>
    ''' The connected repository, or Nothing while disconnected. connectToRepository sets it only
    ''' after the structure check succeeds, and disconnectFromRepository clears it. Most handlers
    ''' below dereference it directly.
    ''' </summary>
    Private _rep As Repository

    ''' <summary>
    ''' The open All Data Sources window and its folder control, or Nothing when that window is
    ''' closed. BrowseDataSources uses them to keep a single instance, and DataSourceForm_Closing
    ''' resets both together.
    ''' </summary>
    Private _dsForm As UserControlAddHostForm
    Private _dsFormFolderControl As RepositoryFolderControl

#Region "development hook"

    'for developer notes to explore..., etc.
    Private Sub developmentHook()
        ' Opens a trace window, raises tracing to Trace detail and writes each known search key
        ' term to the log.
        Dim tf As New TraceOutputForm
        tf.Show()
        TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Trace
        For Each s As String In SearchTermFactory.AllKnownKeyTerms
            TraceLog.Log(TraceLog.TraceDetailLevel.Trace, s)
        Next
        Try
            Dim x As Repository = _rep
        Catch ex As Exception
        End Try

    End Sub

#End Region
#Region " startup and closing "

    ''' <summary>
    ''' Handles exceptions that escape any thread of the AppDomain. The raised object need not be an
    ''' Exception, so TryCast skips anything else. The outer Try keeps a failure while logging from
    ''' raising again inside the handler.
    ''' </summary>
    Private Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Try
            Dim ex As Exception = TryCast(args.ExceptionObject, Exception)
            If Not ex Is Nothing Then
                TraceLog.Log(ex)
            End If
        Catch exx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Logs exceptions that Windows Forms reports from the UI thread's message loop. Any failure
    ''' while logging is swallowed.
    ''' </summary>
    Private Sub ThreadExceptionHandler(ByVal sender As Object, ByVal args As System.Threading.ThreadExceptionEventArgs)
        Try
            TraceLog.Log(args.Exception)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            ' Installs one shared renderer for every ToolStrip, before any child window is
            ' created.
            ToolStripManager.Renderer = CitrusToolStripRenderer.GetInstance

            ' startTrace sets the detail level to Silent before the exception handlers are
            ' attached; the trace settings dialog can change it later.
            startTrace()
            AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf Me.UnhandledExceptionHandler
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Me.ThreadExceptionHandler
            ' The Idle hook carries out deferred refreshes of the recent-changes window; see
            ' ApplicationIdle.
            AddHandler System.Windows.Forms.Application.Idle, AddressOf Me.ApplicationIdle

            ApplicationInfo.LogMSEnvironment()

            Try
                ' An empty ApplicationProperties setting leads to My.Settings.Upgrade, which
                ' carries settings forward from a previous application version before
                ' ApplicationProperties.Load reads them. Failures here are swallowed, so startup
                ' continues with whatever properties did load.
                If My.MySettings.Default.ApplicationProperties = "" Then
                    My.Settings.Upgrade()
                End If
                ApplicationProperties.Load()
            Catch ex As Exception

            End Try

            'make the expensive call that spins-up the circular transformer stuff now instead of when we can't afford the time
            Try
                ' The instance is discarded; only the cost of building it matters here. If
                ' construction fails, the error is logged and the user is told before the current
                ' thread is aborted.
                Dim warmUpRepository As New Repository(New DataTableDataSource)
            Catch ex As Exception
                TraceLog.Log(ex)
                MsgBox("can't build repository serializer?")
                System.Threading.Thread.CurrentThread.Abort()
            End Try

            ' Publishes this form through ApplicationInfo.MainMDIWindow, then installs the GUI
            ' password prompter.
            ApplicationInfo.MainMDIWindow = Me
            setupPasswordPrompts()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs after the window is first displayed, so the dialogs opened here have a visible owner.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try
            ' Every argument after the executable path (element zero) is examined. /DEBUG, in any
            ' letter case, turns on the Debug menu. Any argument naming an existing file becomes
            ' the file to open, and the last such argument wins. For example, "app.exe store.dat
            ' /debug" opens store.dat and shows the Debug menu.
            Dim cla As String() = Environment.GetCommandLineArgs
            Dim debug As Boolean
            If cla.Length > 1 Then
                'open the file named in the 2nd command line parameter...
                Dim fileName As String = Nothing
                Dim i As Integer
                For i = 1 To cla.Length - 1
                    If cla(i).ToUpper = "/DEBUG" Then
                        debug = True
                    ElseIf System.IO.File.Exists(cla(i)) Then
                        fileName = cla(i)
                    End If
                Next
                ' This test is true only when a file was found, because Visual Basic treats
                ' Nothing as equal to an empty string.
                If fileName <> "" Then
                    'developer hack...
                    openRepository(fileName)
                End If
            End If

            DebugMenuItem.Visible = debug

            ' If the file argument did not produce a connection, or there was none, the connection
            ' dialog is shown. If that is cancelled or fails as well, _rep stays Nothing and the
            ' main window closes.
            If (_rep Is Nothing) Then
                openRepository(True)
            End If

            If _rep Is Nothing Then
                Me.Close()
            End If

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try

    End Sub

    ''' <summary>
    ''' One GUIPasswordPrompter instance serves both data sources and repositories, so passphrase
    ''' requests from either go through the same prompter.
    ''' </summary>
    Private Sub setupPasswordPrompts()
        Dim gp As New GUIPasswordPrompter
        DataSource.PasswordProvider = gp
        Repository.PasswordProvider = gp
    End Sub

    Private Sub startTrace()
        TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Silent

    End Sub

    ''' <summary>
    ''' The repository is disconnected first, which saves the visual settings through it, and only
    ''' then are application properties saved. Errors are swallowed, so they never keep the window
    ''' from closing.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            disconnectFromRepository()
            ApplicationProperties.Save()
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Collects the main window layout and the data grid state as mementos in the default user
    ''' visual properties, then persists them through the default storage object.
    ''' disconnectFromRepository calls this before it releases the data source.
    ''' </summary>
    Private Sub SaveVisualSettings()

        Try
            Dim st As UserVisualProperties = UserVisualProperties.DefaultProperties
            st.VisualProperties.UpdateSet(New MainFormVisualPropertyMemento(Me))
            st.VisualProperties.UpdateSet((New DataGridHelper).State)
            Dim userVisualPropsStorage As UserVisualPropertiesRepositoryObject = UserVisualPropertiesRepositoryObject.DefaultUserVisualPropertiesRepositoryObject
            userVisualPropsStorage.Persist()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Titles the window with the repository description, then restores the session's default
    ''' encryption. A failure here leaves the title as it was set up to that point.
    ''' </summary>
    Private Sub RestoreSession()
        Try
            Text = _rep.Description
            RestoreSessionEncryptionSettings()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RestoreSessionEncryptionSettings()
        Try
            ' A saved, non-empty setting is applied only after its passphrase object has been
            ' fetched from the repository. The returned object is discarded. The fetch is where
            ' PasswordChallengeCancelledException can arise when the user cancels the challenge.
            Dim es As EncryptionSettings = UserVisualProperties.DefaultProperties.Session.DefaultEncryptionSettings
            If Not es.IsEmpty Then
                Repository.DefaultRepository.GetObject(es.PassphraseHandle)
                ChangeDefaultEncryptionSettings(es)
            End If
        Catch ex As PasswordChallengeCancelledException
            ' When the challenge is cancelled, the saved default is cleared so it is not offered
            ' on the next connection, and the user is told.
            UserVisualProperties.DefaultProperties.Session.DefaultEncryptionSettings = Nothing
            MessageBoxes.DefaultEncryptionClear()
        Catch ex As Exception
            ' Any other failure also clears the saved default, reports the problem and logs the
            ' exception.
            UserVisualProperties.DefaultProperties.Session.DefaultEncryptionSettings = Nothing
            MessageBoxes.CouldNotChangeEncryption()
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the main window layout and then the data grid state, each in its own Try, so a
    ''' failure in one does not stop the other.
    ''' </summary>
    Private Sub RestoreVisualSettings()
        Try
            Dim memento As MainFormVisualPropertyMemento = MainFormVisualPropertyMemento.GetMemento()
            If Not memento Is Nothing Then
                memento.SetState(Me)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
        Try
            Dim dg As New DataGridHelper
            ' Mirrors SaveVisualSettings, which reads State from a fresh DataGridHelper. The
            ' instance is not kept after the assignment.
            dg.State = DataGridHelperVisualPropertyMemento.GetMemento()

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub ShowTraceSettings()
        Dim f As New TraceSettingsForm
        f.ShowDialog(Me)
    End Sub

#Region " DataSource "

    Private Sub DataSourceShowAllMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataSourceShowAllMenuItem.Click
        BrowseDataSources()
    End Sub

    ''' <summary>
    ''' Re-queries the All Data Sources folder. When that window is closed the field is Nothing, and
    ''' the resulting exception is swallowed, so callers need not check first.
    ''' </summary>
    Public Sub AllDataSourcesRefresh()
        Try
            _dsFormFolderControl.RefreshFolder()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the single All Data Sources MDI child, or brings it forward if it is already open. The
    ''' folder control lists what AllDataSourceDocGenerator produces for the current repository,
    ''' using that generator's default columns. The saved layout memento is applied after Show, and
    ''' failures while applying it are ignored.
    ''' </summary>
    Public Sub BrowseDataSources()
        Try
            If _dsForm Is Nothing Then
                Dim typeName As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(DataSource))
                Dim gen As New AllDataSourceDocGenerator(_rep)
                Dim folderCont As New RepositoryFolderControl(gen, False, True, False, False)
                folderCont.FixedDisplayColumns = gen.DefaultDisplayColumns
                Dim uchf As New UserControlAddHostForm("Data Sources", "All data sources", "Add a data source", folderCont)
                uchf.MdiParent = Me
                ' The Closing handler is what resets _dsForm. Without it the field would keep
                ' pointing at a closed form, and the Else branch would try to show that form.
                AddHandler uchf.Closing, AddressOf DataSourceForm_Closing
                AddHandler uchf.NewButtonClick, AddressOf DataSourceFormNewHandler
                uchf.Show()
                _dsForm = uchf
                _dsFormFolderControl = folderCont
                Try
                    Dim memento As ControlVisualPropertyMemento = UserVisualProperties.DefaultProperties.VisualProperties.GetMemento(AllDataSourcesMementoIdentifier)
                    If Not memento Is Nothing Then
                        memento.SetState(uchf)
                    End If
                Catch ex As Exception

                End Try

            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_dsForm)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window layout under AllDataSourcesMementoIdentifier. Finally clears both fields
    ''' even when saving fails, so the next BrowseDataSources call builds a fresh window.
    ''' </summary>
    Private Sub DataSourceForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            UserVisualProperties.DefaultProperties.VisualProperties.UpdateSet(New ControlVisualPropertyMemento(_dsForm, AllDataSourcesMementoIdentifier))
        Catch ex As Exception
        Finally
            _dsForm = Nothing
            _dsFormFolderControl = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the host form's Add button; starts the same new data source flow as the menu item.
    ''' </summary>
    Private Sub DataSourceFormNewHandler(ByVal sender As Object)
        Try
            NewDataSource()
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region " File|Open"

    Private Sub ShowSplash()

    End Sub

    Private Sub CloseSplash()

    End Sub

#End Region
#Region " File|Open/Close "

    Private Sub FileOpenMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOpenMenuItem.Click
        openRepository(False)
    End Sub

    Private Sub FileCloseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCloseMenuItem.Click
        disconnectFromRepositoryMidSession()
    End Sub

    ''' <summary>
    ''' Shows the connection dialog centered on the current screen. On OK it connects to the
    ''' repository the dialog built; Cancel leaves the current connection untouched.
    ''' </summary>
    Private Sub openRepository(ByVal splash As Boolean)
        Try
            Dim rsf As New RepositoryConnectionForm
            FormHelper.CenterFormInCurrentScreen(rsf)
            If rsf.ShowDialog(Me) = DialogResult.OK Then
                openRepository(splash, rsf.Repository)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets a placeholder title, closes every MDI child and disconnects, then connects to rep. If
    ''' connecting throws, the exception stops here. That leaves _rep Nothing and the title reading
    ''' No connection, which MainForm_Shown relies on to decide whether to close.
    ''' </summary>
    Private Sub openRepository(ByVal splash As Boolean, ByVal rep As Repository)

        Try
            Text = "No connection"

            If splash Then
                ShowSplash()

            End If
            disconnectFromRepositoryMidSession()

            connectToRepository(rep)

        Catch ex As Exception

        Finally
            CloseSplash()
        End Try
    End Sub

    ''' <summary>
    ''' Opens a repository named by a string through StandardRepositoryFactory; MainForm_Shown uses
    ''' this for the command line argument. On success, the repository's data source moves to the
    ''' top of the most-recent list. If opening or connecting throws, that update is skipped because
    ''' the exception is caught first.
    ''' </summary>
    Private Sub openRepository(ByVal standardRep As String)

        Try
            Text = "No connection"

            ShowSplash()
            disconnectFromRepositoryMidSession()
            Dim rep As Repository = StandardRepositoryFactory.OpenRepository(standardRep)
            connectToRepository(rep)
            RepositoryMostRecentConnections.MakeMostMRU(rep.DataSource)

        Catch ex As Exception

        Finally
            CloseSplash()
        End Try
    End Sub

    ''' <summary>
    ''' Verifies the structure before storing the repository anywhere, so _rep and
    ''' Repository.DefaultRepository are set only for a repository that passed VerifyStructure. On
    ''' failure the user sees the error and it is rethrown to the calling openRepository. Errors
    ''' while building the layout are swallowed, so the connection stays in place.
    ''' </summary>
    Private Sub connectToRepository(ByVal rep As Repository)
        Try
            rep.VerifyStructure()
            _rep = rep
            Repository.DefaultRepository = rep
        Catch ex As Exception
            MessageBoxes.UnableToConnectToRepository(ex)
            Throw ex
        End Try

        Try
            DefaultRepositoryStartLayout()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Children are closed first so that their Closing handlers record layout mementos in the user
    ''' visual properties before disconnectFromRepository persists them through SaveVisualSettings.
    ''' </summary>
    Private Sub disconnectFromRepositoryMidSession()
        FormHelper.CloseMdiChildren(Me)
        disconnectFromRepository()

    End Sub

    ''' <summary>
    ''' Does nothing when no repository is connected. Otherwise it saves visual settings, releases
    ''' the data source and clears _rep. If any step throws, the Catch still clears _rep.
    ''' </summary>
    Private Sub disconnectFromRepository()

        Try
            If _rep Is Nothing Then Exit Sub

            SaveVisualSettings()
            _rep.ReleaseDataSource()
            _rep = Nothing
            System.Diagnostics.Trace.Flush()
        Catch ex As Exception
            _rep = Nothing
        End Try


    End Sub


#End Region
#Region " FileNew "

    ''' <summary>
    ''' Opens the connection dialog on its New tab. The resulting repository goes through the same
    ''' openRepository path as File Open.
    ''' </summary>
    Private Sub FileNewMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNewMenuItem.Click
        Try
            Dim rsf As New RepositoryConnectionForm(RepositoryConnectionForm.OpeningTab.[New])
            If rsf.ShowDialog(Me) = DialogResult.OK Then
                openRepository(False, rsf.Repository)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds the start layout for a newly connected repository. It compares the favorites folder's
    ''' last create time before and after fetching the folder. A difference leads to first-time
    ''' setup: a modal default-key dialog, an offer to choose existing settings if the default is
    ''' still empty, and moving favorites to the default encryption when one exists. The start
    ''' windows are then opened.
    ''' </summary>
    Private Sub DefaultRepositoryStartLayout()
        Try
            If _rep IsNot Nothing Then
                CloseSplash()

                ' For example, if LastCreateTime reads T and Folder(_rep) has to create the
                ' folder, the second read differs from T and the setup runs. If the folder already
                ' existed, both reads match and setup is skipped.
                Dim firstTimeCreate As DateTime = UserFavoritesFolder.LastCreateTime
                Try
                    Dim userFavoritesObjectFolder As RepositoryFolder = UserFavoritesFolder.Folder(_rep)
                Catch ex As Exception
                    ' A wrong or cancelled passphrase for existing favorites must not stop the
                    ' rest of the layout; ShowFavoritesFolder asks again.
                    TraceLog.Log(ex)
                End Try
                If firstTimeCreate <> UserFavoritesFolder.LastCreateTime Then
                    'if the guts of user favorites were remade we have to make sure there's a default encryption password handle
                    CreateNewEncryptionKeyModal(True)
                    ' The key dialog was asked to make its key the default. If the default is
                    ' still empty afterwards, for instance because the dialog was cancelled, the
                    ' user may pick existing settings instead.
                    If _rep.DefaultEncryptionSettings.IsEmpty Then
                        If MessageBoxes.DefaultEncryptionClearUseExistingYN = MsgBoxResult.Yes Then
                            ChangeDefaultEncryptionSettingsModal()
                        End If
                    End If
                    If Not _rep.DefaultEncryptionSettings.IsEmpty Then
                        UserFavoritesFolder.ChangeEncryptionSettingsToDefault(_rep)
                    End If
                End If


                ' RestoreSession runs after the recent and data source windows open, and the
                ' favorites folder opens last, after the session's encryption default has been
                ' restored.
                updateStatusBar()
                RestoreVisualSettings()
                ShowRecentForm()
                BrowseDataSources()
                RestoreSession()
                ShowFavoritesFolder()
            End If

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

#Region " DataSourceNew "
    Private Sub DataSourceNewMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataSourceNewMenuItem.Click
        Try
            NewDataSource()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a data source template form for the current repository. It is not modal, so each call
    ''' opens another instance.
    ''' </summary>
    Private Sub NewDataSource()
        Dim wse As New DataSourceTemplateForm(_rep)
        wse.MdiParent = Me
        wse.Show()
    End Sub
#End Region

    Private Sub ToolsSearchMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsSearchMenuItem.Click
        ShowSearchForm()
    End Sub

    ''' <summary>
    ''' The single search window, or Nothing when it is closed. searchClosed resets it after saving
    ''' its layout under DefaultSearchFormMementoIdentifier.
    ''' </summary>
    Private _searchForm As System.Windows.Forms.Form
    Private DefaultSearchFormMementoIdentifier As String = "MAIN\DefaultSearchForm"
    ''' <summary>
    ''' Uses the same single-instance pattern as BrowseDataSources: build, wire Closing, show, then
    ''' apply the saved memento, or bring the existing window forward.
    ''' </summary>
    Private Sub ShowSearchForm()
        Try
            If _searchForm Is Nothing Then
                Dim uchf As New UserControlHostForm("Search", New RepositorySearchPane(_rep))
                uchf.MdiParent = Me
                _searchForm = uchf
                AddHandler uchf.Closing, AddressOf Me.searchClosed
                uchf.Show()
                Try
                    Dim memento As ControlVisualPropertyMemento = UserVisualProperties.DefaultProperties.VisualProperties.GetMemento(DefaultSearchFormMementoIdentifier)
                    If Not memento Is Nothing Then
                        memento.SetState(uchf)
                    End If
                Catch ex As Exception

                End Try
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_searchForm)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout, then clears the field in Finally, so a failed save still lets the window
    ''' be reopened.
    ''' </summary>
    Private Sub searchClosed(ByVal sender As Object, ByVal e As EventArgs)
        Try
            UserVisualProperties.DefaultProperties.VisualProperties.UpdateSet(New ControlVisualPropertyMemento(_searchForm, DefaultSearchFormMementoIdentifier))
        Catch ex As Exception
        Finally
            _searchForm = Nothing
        End Try
    End Sub

    Private Sub FileExitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For the two data source types tested here, shows a monitor window on the connection string.
    ''' The title is the data source description, or its ToString when the description is empty. Any
    ''' other data source is cloned, and the clone opens in its default editor.
    ''' </summary>
    Private Sub FileRepositoryInfoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugRepositoryInfoMenuItem.Click
        Try
            If TypeOf _rep.DataSource Is FirebirdDataSource OrElse TypeOf _rep.DataSource Is FirebirdEmbeddedDataSource Then
                Dim rs As String = _rep.DataSource.Description
                If rs = "" Then rs = _rep.DataSource.ToString
                Dim uhc As New UserControlHostForm(rs, New FirebirdMonitorUserControl(_rep.DataSource.AccessFactory.ConnectionString))
                uhc.Show()
                Return
            End If

            Dim cpy As DataSource = _rep.DataSource.Clone
            EditorFormFactory.OpenDefaultEditor(cpy)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Opens a cache properties window for the current repository, a new instance per click.
    ''' </summary>
    Private Sub DocCacheMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectCacheMenuItem.Click
        Dim rcpf As New RepositoryCachePropetiesForm(_rep)
        rcpf.MdiParent = Me
        rcpf.Show()
    End Sub

    Private Sub DataSourcePasswordMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataSourcePasswordMenuItem.Click
        Try
            Dim pwf As New DataSourcePasswordCacheForm
            pwf.MdiParent = Me
            pwf.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub DebugTraceSettingsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugTraceSettingsMenuItem.Click
        ShowTraceSettings()
    End Sub

#Region " encrypt new "
    Private Sub EncAddNewMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncAddNewMenuItem.Click
        Try
            CreateNewEncryptionKey()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the create-password form non-modally as an MDI child. This parameterless overload
    ''' passes makeDefault as False.
    ''' </summary>
    Private Sub CreateNewEncryptionKey()
        CreateNewEncryptionKey(False)
    End Sub

    Private Sub CreateNewEncryptionKey(ByVal makeDefault As Boolean)
        Dim pff As New CreatePasswordForm(_rep, makeDefault)
        pff.MdiParent = Me
        pff.Show()
    End Sub

    ''' <summary>
    ''' Modal variant, used during the start layout so that the check of DefaultEncryptionSettings
    ''' that follows sees the dialog's result.
    ''' </summary>
    Private Sub CreateNewEncryptionKeyModal(ByVal makeDefault As Boolean)
        Dim pff As New CreatePasswordForm(_rep, makeDefault)
        pff.ShowDialog(Me)
    End Sub
#End Region
#Region " encrypt set default "
    Private Sub EncSetDefaultMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncSetDefaultMenuItem.Click
        ChangeDefaultEncryptionSettingsModal()
    End Sub

    ''' <summary>
    ''' Shows the current default settings in a settings control hosted by an OK/Cancel dialog. Only
    ''' OK passes the control's EncryptionSettings on, so Cancel leaves the repository as it was.
    ''' </summary>
    Private Sub ChangeDefaultEncryptionSettingsModal()
        Try
            Dim ref As New RepositoryObjectEncryptionSettingsPropertiesUserControl(_rep, _rep.DefaultEncryptionSettings)
            Dim gf As New UserControlHostOKCancelForm("Set default encryption", ref, True, True)
            If gf.ShowDialog(Me) = DialogResult.OK Then
                ChangeDefaultEncryptionSettings(ref.EncryptionSettings)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the settings on the repository first, because DefaultEncryptionSettingsChanged reads
    ''' them back from there.
    ''' </summary>
    Private Sub ChangeDefaultEncryptionSettings(ByVal es As EncryptionSettings)
        _rep.DefaultEncryptionSettings = es
        DefaultEncryptionSettingsChanged()
    End Sub

    ''' <summary>
    ''' Copies the repository's default encryption into the session properties, where
    ''' RestoreSessionEncryptionSettings looks for it on the next connection, and refreshes the
    ''' status text.
    ''' </summary>
    Public Sub DefaultEncryptionSettingsChanged()
        Dim es As EncryptionSettings = _rep.DefaultEncryptionSettings
        UserVisualProperties.DefaultProperties.Session.DefaultEncryptionSettings = es
        updateStatusBar()
    End Sub
#End Region

    ''' <summary>
    ''' Opens a window that searches the current repository's objects by passphrase, a new instance
    ''' per click.
    ''' </summary>
    Private Sub EncShowUseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncShowUseMenuItem.Click
        Try
            Dim pff As New RepositoryObjectPasswordSearchForm(_rep)
            pff.MdiParent = Me
            pff.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The single passphrase list window, or Nothing. EncFromClosing resets it. Unlike the other
    ''' list windows, it saves no layout memento.
    ''' </summary>
    Private _encForm As UserControlAddHostForm

#Region " EncShowPasswordsMenuItem "

    Private Sub EncShowPasswordsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncShowPasswordsMenuItem.Click
        Try

            If _encForm Is Nothing Then
                Dim gen As New AllRepositoryPassphraseDocGenerator(_rep)
                Dim folderCont As New RepositoryFolderControl(gen, False, True, False, False)
                folderCont.FixedDisplayColumns = gen.DefaultDisplayColumns
                Dim uchf As New UserControlAddHostForm("Available Passphrases", "All passphrases", "Add a passphrase", folderCont)
                AddHandler uchf.NewButtonClick, AddressOf CreateNewEncryptionKeyHandler
                AddHandler uchf.Closing, AddressOf EncFromClosing
                uchf.MdiParent = Me
                uchf.Show()
                _encForm = uchf
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_encForm)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub EncFromClosing(ByVal sender As Object, ByVal e As EventArgs)
        _encForm = Nothing
    End Sub

    Private Sub CreateNewEncryptionKeyHandler(ByVal sender As Object)
        Try
            CreateNewEncryptionKey()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the passphrase list if it is open. The hosted control is cast back to the
    ''' RepositoryFolderControl that EncShowPasswordsMenuItem_Click placed there.
    ''' </summary>
    Public Sub AllEncryptionKeyRefresh()
        Try
            If Not _encForm Is Nothing Then
                DirectCast(_encForm.UserControl, RepositoryFolderControl).RefreshFolder()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Folder generator listing the repository objects whose type description matches
    ''' RepositoryPassphraseChallenge. They are shown with description and owner columns and sorted
    ''' by description.
    ''' </summary>
    Private Class AllRepositoryPassphraseDocGenerator
        Implements IRepositoryFolderGenerator

        Private _rep As Repository
        ''' <summary>
        ''' The type description is computed once per instance and used as the query key in
        ''' Generate.
        ''' </summary>
        Private _dsDesc As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(RepositoryPassphraseChallenge))
        Private _fixedCols As New RepositoryFolderDisplayColumnCollection

        Public Sub New(ByVal rep As Repository)
            _rep = rep
            _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Description)))
            _fixedCols.Add(New RepositoryFolderDisplayColumn(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Owner)))
        End Sub


        Public Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
            Dim retVal As RepositoryFolder
            ' Each call runs a fresh query by type description against the repository.
            retVal = _rep.GetObjectsByType(_dsDesc)
            Return retVal
        End Function

        Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
            Get
                Return _rep
            End Get
        End Property

        Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
            Get
                ' A new sort collection is built on every read, ordering by the name of the
                ' Description key term.
                Return New RepositoryFolderDisplayColumnSortOrderCollection(New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Description.ToString))
            End Get
        End Property

        Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
            Get
                ' Hands out a DeepClone of the fixed column list rather than the field itself.
                Return _fixedCols.DeepClone
            End Get
        End Property
    End Class


#End Region

    ''' <summary>
    ''' Builds the status text from the repository's default encryption. For example, a passphrase
    ''' described as Team key, with a cypher whose ToString is X, gives: Using "Team key" key with X
    ''' encryption. Empty settings give the unencrypted notice instead. It reads _rep directly.
    ''' </summary>
    Private Sub updateStatusBar()
        Dim sb As New System.Text.StringBuilder
        Dim es As EncryptionSettings = _rep.DefaultEncryptionSettings
        If es.IsEmpty Then
            sb.Append("New objects will not be encrypted by default")
        Else
            sb.Append("Using """)
            sb.Append(es.PassphraseHandle.Description)
            sb.Append(""" key with ")
            sb.Append(es.Cypher.ToString)
            sb.Append(" encryption")
        End If
        StatusBar.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Rebuilds the status text on every timer tick.
    ''' </summary>
    Private Sub StatusTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusTimer.Tick
        updateStatusBar()
    End Sub

    ''' <summary>
    ''' Lets the user pick any file and shows its bytes in a simple viewer window owned by this
    ''' form. Cancel does nothing.
    ''' </summary>
    Private Sub DataSourceByteViewerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsByteViewerMenuItem.Click
        If AnyFileOpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            ByteViewerUserControl.ShowSimpleForm(AnyFileOpenFileDialog.FileName, Me)
        End If
    End Sub

    ''' <summary>
    ''' Creates a new repository folder and opens it for editing through a shared
    ''' RepositoryFolderControl helper, logging any failure.
    ''' </summary>
    Private Sub DocNewMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderNewMenuItem.Click
        Try
            RepositoryFolderControl.CreateEditNewFolder()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub DataSetCompareMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsDataSetCompareMenuItem.Click
        OpenComp()
    End Sub

    ''' <summary>
    ''' Opens a data set comparison window for the current repository, a new instance per call.
    ''' </summary>
    Private Sub OpenComp()
        Try
            Dim dsc As New DatasetComparisonForm(_rep)
            dsc.MdiParent = Me
            dsc.Show()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub ToolsChartMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsChartMenuItem.Click
        Try
            Dim dsc As New DatasetChartForm
            dsc.MdiParent = Me
            dsc.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UserFavoritesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFavoritesMenuItem.Click
        ShowFavoritesFolder()
    End Sub

    ''' <summary>
    ''' Fetches the current repository's favorites folder and opens its default editor. The returned
    ''' window is not used further, and failures, such as a cancelled passphrase request, are
    ''' swallowed.
    ''' </summary>
    Private Sub ShowFavoritesFolder()
        Try
            Dim newWin As Form

            newWin = EditorFormFactory.OpenDefaultEditor(UserFavoritesFolder.Folder(_rep))
        Catch ex As Exception

        End Try
    End Sub

    Private _userPropsForm As Form
    ''' <summary>
    ''' Single-instance options window. UserPropsClosed clears the field on FormClosing, so the next
    ''' click builds a new one.
    ''' </summary>
    Private Sub UserPropertiesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsOptionsMenuItem.Click
        Try
            If _userPropsForm Is Nothing Then
                Dim upf As New UserPropertiesForm
                upf.MdiParent = Me
                AddHandler upf.FormClosing, AddressOf UserPropsClosed
                upf.Show()
                _userPropsForm = upf
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_userPropsForm)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UserPropsClosed(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        _userPropsForm = Nothing
    End Sub

    ''' <summary>
    ''' Shows the edition text followed by the executing assembly's display name.
    ''' </summary>
    Private Sub HelpAboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpAboutMenuItem.Click
        Try
            Dim sb As New System.Text.StringBuilder
            sb.Append("Community Edition")
            sb.Append(" (Full)")
            MsgBox(sb.ToString + vbCrLf + System.Reflection.Assembly.GetExecutingAssembly.ToString, MsgBoxStyle.Information, "About")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each create-database item opens its own non-modal MDI form, a new instance per click.
    ''' </summary>
    Private Sub CreateSqlServerDatabaseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateSqlServerDatabaseMenuItem.Click
        Try
            Dim df As New CreateDatabaseSqlServerForm
            df.MdiParent = Me
            df.Show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CreateFbEmbeddedDatabaseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateFbEmbeddedDatabaseMenuItem.Click
        Try
            Dim dff As New CreateDatabaseFirebirdForm
            dff.MdiParent = Me
            dff.Show()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles Popup rather than Click, so the recent-connections submenu is rebuilt every time the
    ''' File menu opens.
    ''' </summary>
    Private Sub MainFileMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainFileMenuItem.Popup
        buildOpenShortcutItems()
    End Sub

    ''' <summary>
    ''' Clears and refills the recent submenu from the most-recent connections, one item per data
    ''' source, with the data source stored in Tag. For example, two saved connections give two
    ''' items and an enabled submenu. An empty list leaves the submenu disabled.
    ''' </summary>
    Private Sub buildOpenShortcutItems()
        Try
            Dim conns As ICollection = RepositoryMostRecentConnections.Connections
            Dim fileOpenGroup As MenuItem = FileRecentMenuItem
            fileOpenGroup.MenuItems.Clear()
            For Each rdsc As DataSource In conns

                Dim mi As New MenuItem(rdsc.ToString)
                mi.Tag = rdsc
                With mi
                    AddHandler .Click, AddressOf Me.ShortcutFileOpenMenuItemClick
                    fileOpenGroup.MenuItems.Add(mi)
                End With

            Next
            fileOpenGroup.Enabled = fileOpenGroup.MenuItems.Count <> 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a repository from the data source in the clicked item's Tag and moves that source to
    ''' the top of the recent list. Only then does it connect through the usual path, so the entry
    ''' moves up even if connecting fails.
    ''' </summary>
    Private Sub ShortcutFileOpenMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim mi As MenuItem = CType(sender, MenuItem)
            Dim ds As DataSource = CType(mi.Tag, DataSource)
            Dim rep As New Repository(ds)
            RepositoryMostRecentConnections.MakeMostMRU(rep.DataSource)
            openRepository(False, rep)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Gives each MDI child the main window's icon when it becomes active.
    ''' </summary>
    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MdiChildActivate
        Dim f As Form = ActiveMdiChild
        If f IsNot Nothing Then
            If f.Icon IsNot Me.Icon Then
                f.Icon = Me.Icon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds each MDI child's size from its last Normal window state, so callers can learn the
    ''' restored size of a child that is currently maximized or minimized. Entries are added on a
    ''' child's first activation and removed when it closes.
    ''' </summary>
    Private lastNormalSizes As New Dictionary(Of System.Windows.Forms.Form, System.Drawing.Size)

    Private Sub lastNormalSizeMDIWatcher(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
        ' sender is this form, and its ActiveMdiChild is the child just activated. Each child is
        ' registered once, with its current size and its Resize and FormClosed handlers.
        Dim newChild As Form = TryCast(sender, Form).ActiveMdiChild
        If newChild IsNot Nothing Then
            If Not lastNormalSizes.ContainsKey(newChild) Then
                lastNormalSizes.Add(newChild, newChild.Size)
                AddHandler newChild.Resize, AddressOf lastNormalResizeHandler
                AddHandler newChild.FormClosed, AddressOf lastNormalCloseHandler
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only resizes in Normal state update the entry, so maximizing keeps the size the child had
    ''' before.
    ''' </summary>
    Private Sub lastNormalResizeHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As Form = TryCast(sender, Form)
        If f IsNot Nothing Then
            If f.WindowState = FormWindowState.Normal Then
                lastNormalSizes.Item(f) = f.Size
            End If
        End If
    End Sub

    Private Sub lastNormalCloseHandler(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        lastNormalSizes.Remove(CType(sender, Form))
    End Sub

    ''' <summary>
    ''' A control that is not a Form has no tracked entry and reports its current Size. Forms go to
    ''' the tracked overload.
    ''' </summary>
    Public Function LastNormalMDIChildSize(ByVal c As Control) As System.Drawing.Size
        If TypeOf c Is Form Then
            Return LastNormalMDIChildSize(CType(c, Form))
        Else
            Return c.Size
        End If
    End Function

    ''' <summary>
    ''' A form that was never activated as an MDI child is not in the dictionary, so its current
    ''' Size is returned.
    ''' </summary>
    Public Function LastNormalMDIChildSize(ByVal f As System.Windows.Forms.Form) As System.Drawing.Size
        Try
            If Not lastNormalSizes.ContainsKey(f) Then
                Return f.Size
            Else
                Return lastNormalSizes.Item(f)
            End If
        Catch ex As Exception

        End Try
    End Function

    Private Sub OpenToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenToolStripButton.Click
        openRepository(False)
    End Sub

    Private Sub FindToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindToolStripButton1.Click
        ShowSearchForm()
    End Sub

    Private Sub AllDataSourcesToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AllDataSourcesToolStripButton.Click
        BrowseDataSources()
    End Sub

    Private Sub FavoritesToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FavoritesToolStripButton.Click
        ShowFavoritesFolder()
    End Sub

    Private _connectionOptionsForm As Form
    ''' <summary>
    ''' Single-instance capabilities window, cleared by ConnectionOptionsForm_Closing.
    ''' </summary>
    Private Sub ConnectionOptionsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectionOptionsMenuItem.Click
        Try
            If _connectionOptionsForm Is Nothing Then
                Dim pcf As New PlatformCapabilitiesForm
                pcf.MdiParent = Me
                _connectionOptionsForm = pcf
                AddHandler pcf.FormClosing, AddressOf Me.ConnectionOptionsForm_Closing
                pcf.Show()
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_connectionOptionsForm)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub ConnectionOptionsForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        _connectionOptionsForm = Nothing
    End Sub

    ''' <summary>
    ''' Records the main window's size into the Shared LastNormalSize only while it is Normal, so
    ''' maximizing or minimizing does not overwrite it.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Normal Then
            LastNormalSize = Me.Size
        End If
    End Sub

    Public Shared LastNormalSize As Drawing.Size

    Private _recentForm As Form
    Private _recentControl As RepositoryFolderControl
    Private RecentFormMementoIdentifier As String = "MAIN\RecentRepositoryChangesForm"
    ''' <summary>
    ''' Set by repository change events and consumed in ApplicationIdle, so a burst of changes leads
    ''' to one refresh once the message queue empties. For example, ten ObjectChanged events before
    ''' the next idle produce one RefreshFolder call.
    ''' </summary>
    Private _refreshRecentPending As Boolean = False

    Private Sub ToolsRecentMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsRecentMenuItem.Click
        ShowRecentForm()
    End Sub

    Private Sub RepositoryHasChangedSomethingUpdateRecent(ByVal sender As Repository, ByVal e As Repository.ObjectChangedEventArgs)
        Try
            _refreshRecentPending = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The flag is cleared before refreshing, so a change raised during the refresh schedules
    ''' another pass. If the recent window is closed, the pending flag is simply dropped. The test
    ''' is on _recentForm, not _recentControl.
    ''' </summary>
    Private Sub ApplicationIdle(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If _refreshRecentPending Then
                _refreshRecentPending = False
                If Not _recentForm Is Nothing Then
                    _recentControl.RefreshFolder()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Besides the usual single-instance setup, subscribes to the repository's ObjectChanged event.
    ''' recentClosed unsubscribes, so the subscription lasts as long as the window.
    ''' </summary>
    Private Sub ShowRecentForm()
        Try
            If _recentForm Is Nothing Then
                _recentControl = New RepositoryFolderControl(_rep.RecentChangesGenerator, False, True, False, True)
                Dim uchf As New UserControlHostForm("Recent Analysis", _recentControl)
                uchf.MdiParent = Me
                _recentForm = uchf
                AddHandler uchf.Closing, AddressOf recentClosed
                AddHandler _rep.ObjectChanged, AddressOf RepositoryHasChangedSomethingUpdateRecent
                uchf.Show()
                Try
                    Dim memento As ControlVisualPropertyMemento = UserVisualProperties.DefaultProperties.VisualProperties.GetMemento(RecentFormMementoIdentifier)
                    If Not memento Is Nothing Then
                        memento.SetState(uchf)
                    End If
                Catch ex As Exception
                End Try
            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(_recentForm)
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unsubscribes from the _rep that ShowRecentForm subscribed to and saves the layout. Finally
    ''' clears _recentForm so the next ShowRecentForm builds a new window.
    ''' </summary>
    Private Sub recentClosed(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RemoveHandler _rep.ObjectChanged, AddressOf RepositoryHasChangedSomethingUpdateRecent
            UserVisualProperties.DefaultProperties.VisualProperties.UpdateSet(New ControlVisualPropertyMemento(_recentForm, RecentFormMementoIdentifier))
        Catch ex As Exception
        Finally
            _recentForm = Nothing
        End Try
    End Sub

End Class
