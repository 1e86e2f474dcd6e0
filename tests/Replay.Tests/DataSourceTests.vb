Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Data sources, the schema browser, SQL commands with their results, and Map and Execute,
''' on a Firebird Embedded file and on the Firebird server at 127.0.0.1:3050.
''' </summary>
<TestFixture>
Public Class DataSourceTests

#Region " Helpers "

    ''' <summary>Shows the main window as the program starts it on this repository file.</summary>
    Private Shared Function StartProgram(ByVal file As String) As MainForm
        ' The saved arguments are put back in the Finally block, so only the MainForm built here
        ' sees the repository file as its argument; slot 0 keeps the first of the saved arguments,
        ' as cla = {saved(0), file}.
        Dim saved As String() = Environment.GetCommandLineArgs
        Dim cla As String() = {saved(0), file}
        mono_runtime_set_main_args(cla.Length, cla)
        Try
            Dim f As New MainForm
            f.Show()
            ' The form is returned only after an MDI child whose title ends in "Favorites" exists,
            ' so every test starts from a main window that has already opened the repository file
            ' it was given.
            Pump(Function() f.MdiChildren.Any(Function(c) c.Text.EndsWith("Favorites")))
            Return f
        Finally
            mono_runtime_set_main_args(saved.Length, saved)
        End Try
    End Function

    ''' <summary>A repository the main window opens without asking for a new passphrase.</summary>
    Private Shared Function NewRepository() As TestRepository
        Dim t As TestRepository = TestProgram.NewRepository()
        ' The password cache is emptied so a password given in an earlier test is never reused;
        ' tests that count prompts, such as PasswordIsAskedOncePerEqualSource expecting exactly
        ' two, rely on starting with nothing cached.
        DataSource.ClearPasswordCache()
        Return t
    End Function

    ''' <summary>
    ''' Looks up a non-public instance method by name and by the runtime types of the given
    ''' arguments, then invokes it on o. Because the types come from a.GetType, no argument may be
    ''' Nothing. With no arguments it finds a parameterless method, as lastExecutionResults is
    ''' called.
    ''' </summary>
    Private Shared Function Run(ByVal o As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return o.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing,
                            args.Select(Function(a) a.GetType).ToArray, Nothing).Invoke(o, args)
    End Function

    ''' <summary>
    ''' Waits until at least one open form of type T exists, then returns the last one in
    ''' Application.OpenForms, so when several are open the test gets the newest.
    ''' </summary>
    Private Shared Function Opened(Of T As Form)() As T
        Pump(Function() Application.OpenForms.OfType(Of T).Any)
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    ''' <summary>The window hosting a control of this type.</summary>
    Private Shared Function Hosted(Of T As Control)() As T
        ' Only each form's direct controls are searched, not nested ones, so the control must sit
        ' straight on its host form; Last again prefers the most recently opened host.
        Pump(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.Controls.OfType(Of T).Any))
        Return Application.OpenForms.Cast(Of Form).Last(Function(f) f.Controls.OfType(Of T).Any).Controls.OfType(Of T).First
    End Function

    ''' <summary>
    ''' Runs action while answering, in turn, each modal window it opens: a password prompt gets
    ''' the next answer and OK; a message box gets the button named by an answer "!Name" next in
    ''' line, or is closed. Returns what each window said, in order.
    ''' </summary>
    Private Shared Function Answering(ByVal action As Action, ByVal ParamArray answers As String()) As List(Of String)
        ' Each entry records the text of one answered window, in the order the windows appeared.
        Dim said As New List(Of String)
        Dim queue As New Queue(Of String)(answers)
        ' Every form already open before the action is marked as seen, so only windows the action
        ' itself opens are ever answered.
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        ' A timer is needed because a modal window blocks action() until it closes; the Tick
        ' handler still runs while the modal window pumps messages, which lets it fill in and
        ' dismiss that window.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                    ' A form that is not yet modal is skipped without being added
                                    ' to seen, so it is still handled on a later tick if it
                                    ' becomes modal.
                                    If seen.Contains(f) OrElse Not f.Modal Then Continue For
                                    seen.Add(f)
                                    ' A window counts as a password prompt only if it has a direct
                                    ' child named PasswordTextBox; every other modal window is
                                    ' handled as a message box.
                                    Dim box As Control = f.Controls.Find("PasswordTextBox", False).FirstOrDefault
                                    If box IsNot Nothing Then
                                        said.Add(f.Controls("PromptLabel").Text)
                                        ' If no answers are left, Dequeue throws, so each test
                                        ' must supply one answer per password prompt it expects.
                                        box.Text = queue.Dequeue
                                        f.DialogResult = DialogResult.OK
                                    Else
                                        said.Add(CStr(Member(f, "msgbox_text")))
                                        ' A message box consumes an answer only if the next one
                                        ' starts with "!". A plain answer stays queued for the
                                        ' next password prompt and the box is just closed: in
                                        ' WrongPasswordIsAskedForAgain, after "wrong" the failure
                                        ' box sees "masterkey" at the front, closes, and the
                                        ' following prompt receives "masterkey".
                                        If queue.Count > 0 AndAlso queue.Peek.StartsWith("!") Then
                                            Dim name As String = queue.Dequeue.Substring(1)
                                            ' Any button is found first, then the matching one
                                            ' among its siblings; "&" is removed from the captions
                                            ' so "!Yes" matches a button captioned "&Yes".
                                            Found(Of Button)(f).Parent.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = name).PerformClick()
                                        Else
                                            f.Close()
                                        End If
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            action()
        Finally
            ' Disposing the timer stops it, so no window opened after the action returns is
            ' answered by this call.
            tm.Dispose()
        End Try
        Return said
    End Function

    ''' <summary>
    ''' Appended to every embedded connection string so the client loads this library for the
    ''' embedded engine.
    ''' </summary>
    Private Shared ReadOnly EmbeddedLibrary As String = "ClientLibrary=libfbclient.so.2;"

    ''' <summary>
    ''' A database with CUSTOMERS (as many rows as asked), ORDERS and a quoted "Order Lines".
    ''' A server database sits in the temporary folder, which the firebird user can write.
    ''' </summary>
    Private Shared Function NewDatabase(ByVal server As Boolean, ByVal customers As Integer) As String
        ' A new GUID in each file name gives every test its own database file in the temporary
        ' folder.
        Dim file As String = Path.Combine(Path.GetTempPath(), "replay-ds-" & Guid.NewGuid.ToString("N") & ".fdb")
        Dim cs As String = DatabaseConnectionString(file, server)
        ' The arguments are the page size (4096), forced writes on, and overwrite on, so an
        ' existing file of the same name would be replaced.
        FbConnection.CreateDatabase(cs, 4096, True, True)
        Using cn As New FbConnection(cs)
            cn.Open()
            ' The quoted "Order Lines" keeps its space and mixed case, so tests can check that the
            ' program quotes it in the Firebird dialect.
            Dim sql As New List(Of String) From {
                "CREATE TABLE CUSTOMERS (ID INTEGER NOT NULL, NAME VARCHAR(40), CITY VARCHAR(40), BALANCE NUMERIC(10,2))",
                "CREATE TABLE ORDERS (ORDER_ID INTEGER, CUSTOMER_ID INTEGER)",
                "CREATE TABLE ""Order Lines"" (LINE INTEGER)",
                "INSERT INTO ""Order Lines"" VALUES (1)"}
            For i As Integer = 1 To customers
                ' For i = 3 this adds (3, 'Name3', 'Oslo', 3.5); odd IDs get Oslo and even IDs get
                ' Rome, which later tests use to predict how many rows a filter returns.
                sql.Add("INSERT INTO CUSTOMERS VALUES (" & i & ", 'Name" & i & "', '" & If(i Mod 2 = 0, "Rome", "Oslo") & "', " & i & ".5)")
            Next
            ' Each statement runs through its own command on the one open connection, in list
            ' order, so the tables exist before the inserts run.
            For Each s As String In sql
                Using c As New FbCommand(s, cn)
                    c.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return file
    End Function

    Private Shared Function DatabaseConnectionString(ByVal file As String, ByVal server As Boolean) As String
        ' The server form reaches the database over TCP at the local address; pooling is off here
        ' and in the embedded form so closed connections do not keep the file in use.
        If server Then Return "DataSource=127.0.0.1;Port=3050;Database=" & file & ";User=SYSDBA;Password=masterkey;Pooling=false"
        ' ServerType=1 selects the embedded engine, which opens the file in process instead of
        ' through the server.
        Return "ServerType=1;Database=" & file & ";User=SYSDBA;Password=;Pooling=false;" & EmbeddedLibrary
    End Function

    Private Shared Sub Execute(ByVal file As String, ByVal server As Boolean, ByVal sql As String)
        Using cn As New FbConnection(DatabaseConnectionString(file, server)), c As New FbCommand(sql, cn)
            cn.Open()
            c.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' No password is set on the source, so every connection made through it prompts for one; the
    ''' tests that connect answer that prompt through Answering.
    ''' </summary>
    Private Shared Function ServerSource(ByVal file As String) As FirebirdDataSource
        Dim ds As New FirebirdDataSource
        ds.Description = "Server source"
        ds.Username = "SYSDBA"
        ds.Database = file
        ds.NetworkLocation.Address = "127.0.0.1"
        Return ds
    End Function

    ''' <summary>
    ''' The source is saved into rep and the same instance is returned, typed as T, so a test can
    ''' store a source and keep using it in one expression.
    ''' </summary>
    Private Shared Function Stored(Of T As DataSource)(ByVal rep As Repository, ByVal ds As T) As T
        ds.Repository = rep
        ds.Persist()
        Return ds
    End Function

    ''' <summary>The first control of this type inside c.</summary>
    Private Shared Function Found(Of T As Control)(ByVal c As Control) As T
        ' A depth-first search in which c itself counts, so the first match in child order wins
        ' and Nothing means no control of type T exists below c.
        If TypeOf c Is T Then Return CType(c, T)
        For Each child As Control In c.Controls
            Dim r As T = Found(Of T)(child)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    Private Shared Function TreeTexts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
    End Function

    ''' <summary>
    ''' MDI children are closed before the main window and the connection pools are cleared, so the
    ''' test's database files are no longer held open when DeleteDatabases runs.
    ''' </summary>
    Private Shared Sub CloseAll(ByVal f As MainForm)
        For Each c As Form In f.MdiChildren
            c.Close()
        Next
        f.Close()
        FbConnection.ClearAllPools()
    End Sub

    Private Shared Sub DeleteDatabases(ByVal ParamArray files As String())
        ' The pools are cleared again before deleting, because any pooled connection still open
        ' would keep a file in use.
        FbConnection.ClearAllPools()
        For Each file As String In files
            System.IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' Points Mono's registry, which it keeps in files, at another folder (Nothing: its own).
    ''' </summary>
    Private Shared Sub UseRegistryFolder(ByVal folder As String)
        ' Reflection reaches Mono's internal KeyHandler: machine_store is set to the new folder,
        ' and both handler tables are cleared so registry keys opened earlier are not reused with
        ' their old location.
        Dim handler As Type = GetType(Microsoft.Win32.Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        Const flags As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic
        handler.GetField("machine_store", flags).SetValue(Nothing, folder)
        CType(handler.GetField("key_to_handler", flags).GetValue(Nothing), Hashtable).Clear()
        CType(handler.GetField("dir_to_handler", flags).GetValue(Nothing), Hashtable).Clear()
    End Sub

#End Region

    ' The Data Sources window lists every data source and nothing else; its Add button
    ' starts a new one.
    <Test>
    Public Sub DataSourcesWindowListsTheDataSources()
        Using t As TestRepository = NewRepository()
            ' Two stored sources and one plain folder are created; the folder must not appear in
            ' the list, since the window shows data sources only.
            Stored(t.Repository, New FirebirdEmbeddedDataSource("/data/a.fdb") With {.Description = "Embedded A"})
            Stored(t.Repository, ServerSource("/data/b.fdb"))
            t.NewFolder("Not a source")
            Dim f As MainForm = StartProgram(t.FileName)
            CType(Member(f, "DataSourceShowAllMenuItem"), MenuItem).PerformClick()
            Dim host As UserControlAddHostForm = Opened(Of UserControlAddHostForm)()
            Dim list As ListView = CType(Member(Found(Of RepositoryFolderControl)(host), "FolderListView"), ListView)
            ' AreEquivalent ignores order, so only which items are listed is checked, not how they
            ' are sorted.
            CollectionAssert.AreEquivalent({"Embedded A", "Server source"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            CType(Member(host, "AddButton"), Button).PerformClick()
            Assert.AreEqual("New Data Source", Opened(Of DataSourceTemplateForm)().Text)
            CloseAll(f)
        End Using
    End Sub

    ' A Firebird Embedded source picked from the template, given its file and confirmed, is
    ' saved and its schema opens.
    <Test>
    Public Sub NewEmbeddedSourceIsSavedAndBrowsed()
        Dim db As String = NewDatabase(False, 3)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            CType(Member(f, "DataSourceNewMenuItem"), MenuItem).PerformClick()
            Dim template As DataSourceTemplateForm = Opened(Of DataSourceTemplateForm)()
            Dim kinds As ListView = CType(Member(template, "ConnectionsListView"), ListView)
            ' Selecting the item before OK is what picks the kind of source to create.
            kinds.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Firebird Embedded").Selected = True
            CType(Member(template, "FormOKButton"), Button).PerformClick()
            Dim config As DataSourceConfigurationForm = Opened(Of DataSourceConfigurationForm)()
            CType(Member(config, "FilenameTextBox"), TextBox).Text = db
            CType(Member(config, "FormOKButton"), Button).PerformClick()
            Dim browser As DataSourceObjectBrowserForm = Opened(Of DataSourceObjectBrowserForm)()
            Dim tree As TreeView = CType(Member(browser, "DataSourceTreeView"), TreeView)
            ' The tables appear as children of the single root node; the quoted table keeps its
            ' case as "Order Lines".
            CollectionAssert.AreEquivalent({"CUSTOMERS", "ORDERS", "Order Lines"}, TreeTexts(tree.Nodes(0).Nodes))
            ' The repository holds only this one source, so item 0 of the generated list is the
            ' one the editor saved.
            Dim saved As DataSource = CType(t.Repository.GetObject(New AllDataSourceDocGenerator(t.Repository).Generate.Items(0)), DataSource)
            Assert.AreEqual("New Firebird Embedded Connection", saved.Description)
            Assert.AreEqual(db, CType(saved, FirebirdEmbeddedDataSource).DataSourcePath.Path)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' When the connection fails: the editor asks before saving (No keeps it open
    ' and unsaved, Yes saves without opening the schema), and the browser asks before retrying.
    <Test>
    Public Sub FailedConnectionAsksBeforeSavingOrRetrying()
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            ' Pointing at a file that does not exist in the test folder makes every connection
            ' attempt fail.
            Dim missing As New FirebirdEmbeddedDataSource(Path.Combine(t.Folder, "missing.fdb"))
            Dim config As New DataSourceConfigurationForm(missing, Repository.DefaultRepository)
            config.Show()
            Dim ok As Button = CType(Member(config, "FormOKButton"), Button)
            ' Single also checks that exactly one window opened; answering No must leave the
            ' editor visible and nothing saved.
            StringAssert.EndsWith("Continue with save?", Answering(Sub() ok.PerformClick(), "!No").Single)
            Assert.IsTrue(config.Visible)
            Assert.AreEqual(0, New AllDataSourceDocGenerator(t.Repository).Generate.Items.Count)
            ' Answering Yes to the same question saves the source and closes the editor, even
            ' though the connection still fails.
            Answering(Sub() ok.PerformClick(), "!Yes")
            Assert.IsFalse(config.Visible)
            Assert.AreEqual(1, New AllDataSourceDocGenerator(t.Repository).Generate.Items.Count)

            ' Two windows are expected: the first gets Yes, the second, ending in "Retry?", gets
            ' No, after which no browser window may remain open.
            Dim said As List(Of String) = Answering(Sub() EditorFormFactory.OpenDataSourceBrowser(missing), "!Yes", "!No")
            Assert.AreEqual(2, said.Count)
            StringAssert.EndsWith("Retry?", said(1))
            Assert.IsFalse(Application.OpenForms.OfType(Of DataSourceObjectBrowserForm).Any)
            CloseAll(f)
        End Using
    End Sub

    ' Test with a wrong server password reports the failure, and the next Test asks again.
    <Test>
    Public Sub WrongPasswordIsAskedForAgain()
        Dim db As String = NewDatabase(True, 1)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            Dim config As New DataSourceConfigurationForm(ServerSource(db), t.Repository)
            config.Show()
            Dim test As Button = CType(Member(config, "TestConnectionButton"), Button)
            ' Both clicks run inside one Answering call, so the four windows come back in order:
            ' first prompt, failure message, second prompt, success message.
            Dim said As List(Of String) = Answering(Sub()
                                                        test.PerformClick()
                                                        test.PerformClick()
                                                    End Sub, "wrong", "masterkey")
            Assert.AreEqual(4, said.Count, String.Join("|", said))
            ' The prompt names the source in its ToString form, kind then address, database and
            ' user, as ToStringShowsTheCapabilityParts checks.
            StringAssert.StartsWith("Enter the password for Firebird: 127.0.0.1." & db & " as SYSDBA", said(0))
            StringAssert.Contains("password", said(1))
            StringAssert.StartsWith("Enter the password", said(2))
            Assert.AreEqual("Connnection successful.", said(3))
            config.Close()
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' The editor opened on a stored source saves the changed details.
    <Test>
    Public Sub EditedDetailsAreSaved()
        Dim db1 As String = NewDatabase(True, 1), db2 As String = NewDatabase(True, 2)
        Using t As TestRepository = NewRepository()
            Dim ds As FirebirdDataSource = Stored(t.Repository, ServerSource(db1))
            Dim f As MainForm = StartProgram(t.FileName)
            ' Opening the default editor on the stored source's handle yields its configuration
            ' form, already filled with db1.
            Dim config As DataSourceConfigurationForm = CType(EditorFormFactory.OpenDefaultEditor(t.Repository, ds.CreateHandle), DataSourceConfigurationForm)
            Assert.AreEqual(db1, CType(Member(config, "DatabaseTextBox"), TextBox).Text)
            CType(Member(config, "DatabaseTextBox"), TextBox).Text = db2
            CType(Member(config, "DescriptionTextBox"), TextBox).Text = "Moved"
            ' OK connects to the new database, so a password prompt appears and is answered inside
            ' Answering.
            Answering(Sub() CType(Member(config, "FormOKButton"), Button).PerformClick(), "masterkey")
            ' Clearing the cache makes GetObject read the saved record instead of returning the
            ' instance already in memory.
            t.Repository.ClearCache()
            Dim saved As FirebirdDataSource = CType(t.Repository.GetObject(ds.Identifier), FirebirdDataSource)
            Assert.AreEqual("Moved", saved.Description)
            Assert.AreEqual(db2, saved.Database)
            CloseAll(f)
        End Using
        DeleteDatabases(db1, db2)
    End Sub

    ' The driver button of a generic source lists the OLE DB providers and ODBC drivers
    ' the registry holds; here a registry folder of the test's own holds one of each.
    <Test>
    Public Sub DriverButtonListsTheRegisteredDrivers()
        ' The registry is redirected before any key is created, and the Finally block restores
        ' Mono's own folder and removes the test folder even when an assertion fails.
        Dim reg As String = Path.Combine(Path.GetTempPath(), "replay-reg-" & Guid.NewGuid.ToString("N"))
        UseRegistryFolder(reg)
        Try
            ' Only the first CLSID key gets an "OLE DB Provider" subkey; the second has none, and
            ' since the expected OLE list has a single row, a class without that subkey must not
            ' be listed.
            Using odbc = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"),
                  ole = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("CLSID\{11111111-2222-3333-4444-555555555555}\OLE DB Provider"),
                  progId = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("CLSID\{11111111-2222-3333-4444-555555555555}\ProgID"),
                  other = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("CLSID\{99999999-2222-3333-4444-555555555555}")
                odbc.SetValue("SQLite3", "Installed")
                ' The provider key's default value gives the provider's name and the ProgID key's
                ' default gives its identifier, which together form the expected row
                ' "TestProv.1|Test Provider".
                ole.SetValue("", "Test Provider")
                progId.SetValue("", "TestProv.1")
            End Using
            Dim config As New DataSourceConfigurationForm(New GenericDataSource)
            config.Show()
            CType(Member(config, "ShowDriversButton"), Button).PerformClick()
            ' Each driver window is found by a title ending in "Drivers", and its grid rows are
            ' flattened into "a|b" strings joined by ";" so each window can be compared as one
            ' string.
            Dim shown As Dictionary(Of String, String) = Application.OpenForms.OfType(Of UserControlHostForm).Where(Function(h) h.Text.EndsWith("Drivers")).ToDictionary(
                Function(h) h.Text, Function(h) String.Join(";", CType(Member(Member(h.Controls(0), "Grid"), "DataSource"), DataView).Table.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray))))
            Assert.AreEqual("TestProv.1|Test Provider", shown("Ole Drivers"))
            Assert.AreEqual("SQLite3", shown("ODBC Drivers"))
            For Each h As Form In Application.OpenForms.OfType(Of UserControlHostForm).ToArray
                h.Close()
            Next
            config.Close()
        Finally
            UseRegistryFolder(Nothing)
            Directory.Delete(reg, True)
        End Try
    End Sub

    ' The schema browser lists tables and, on selection, their columns; F5 reads the schema
    ' again; Ctrl+C copies the name quoted in the source's dialect.
    <Test>
    Public Sub SchemaBrowserListsTablesColumnsAndRefreshes()
        Dim db As String = NewDatabase(True, 1)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            Answering(Sub() EditorFormFactory.OpenDataSourceBrowser(Stored(t.Repository, ServerSource(db))), "masterkey")
            Dim browser As DataSourceObjectBrowserForm = Opened(Of DataSourceObjectBrowserForm)()
            Dim tree As TreeView = CType(Member(browser, "DataSourceTreeView"), TreeView)
            Dim root As TreeNode = tree.Nodes(0)
            ' Selecting the table loads its columns as child nodes, each shown as the name, three
            ' spaces, and the type in lower case.
            tree.SelectedNode = root.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "CUSTOMERS")
            Assert.AreEqual({"ID   integer", "NAME   varchar(40)", "CITY   varchar(40)", "BALANCE   numeric(10,2)"}, TreeTexts(tree.SelectedNode.Nodes))

            ' The table is created outside the program, so it can only appear in the tree after
            ' the schema is read again.
            Execute(db, True, "CREATE TABLE SUPPLIERS (ID INTEGER)")
            ' The key handler is called directly through Run with a synthetic F5 event instead of
            ' sending real keystrokes to the tree.
            Run(browser, "DataSourceTreeView_KeyDown", tree, New KeyEventArgs(Keys.F5))
            CollectionAssert.Contains(TreeTexts(tree.Nodes(0).Nodes), "SUPPLIERS")

            tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Order Lines")
            ' Keys.C Or Keys.Control forms the Ctrl+C key data; the name is copied quoted because
            ' it contains a space.
            Run(browser, "DataSourceTreeView_KeyDown", tree, New KeyEventArgs(Keys.C Or Keys.Control))
            Assert.AreEqual("""Order Lines""", Clipboard.GetText)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' New SQL Command on a table opens a command that selects from it in the source's
    ' dialect; on the root node the text is empty.
    <Test>
    Public Sub NewSqlCommandSelectsFromTheTable()
        Dim db As String = NewDatabase(False, 1)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            ' An embedded source needs no password, so the browser opens without Answering.
            EditorFormFactory.OpenDataSourceBrowser(Stored(t.Repository, New FirebirdEmbeddedDataSource(db)))
            Dim browser As DataSourceObjectBrowserForm = Opened(Of DataSourceObjectBrowserForm)()
            Dim tree As TreeView = CType(Member(browser, "DataSourceTreeView"), TreeView)
            tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Order Lines")
            Run(browser, "NewSqlCommand_Click", tree, EventArgs.Empty)
            Dim cmd As DataSourceTextCommand = CType(Member(Hosted(Of SqlCommandControl)(), "DisplayedCommand"), DataSourceTextCommand)
            ' The generated text puts each clause on its own line ending in CRLF, while the
            ' description holds the same query on one line.
            Assert.AreEqual("select *" & vbCrLf & "from ""Order Lines""" & vbCrLf, cmd.CommandText)
            Assert.AreEqual("select * from ""Order Lines""", cmd.Description)
            Hosted(Of SqlCommandControl)().ParentForm.Close()

            ' On the root node there is no table to select from, so the new command has no text at
            ' all.
            Run(browser, "NewSqlCommandOnConnection", tree, EventArgs.Empty)
            Assert.AreEqual(Nothing, CType(Member(Hosted(Of SqlCommandControl)(), "DisplayedCommand"), DataSourceTextCommand).CommandText)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ''' <summary>Types the text into the SQL window and runs it with F5, as the user does.</summary>
    Private Shared Function RunSql(ByVal sql As SqlCommandControl, ByVal text As String) As DataSourceTextCommand
        Dim box As RichTextBox = CType(Member(sql, "CommandRichTextBox"), RichTextBox)
        box.Text = text
        ' The command shown before the run is kept because a run may replace it with a new
        ' command, as a failing statement does, and the wait below must cope with either case.
        Dim before As Object = Member(sql, "DisplayedCommand")
        Run(sql, "CommandRichTextBox_KeyDown", box, New KeyEventArgs(Keys.F5))
        ' The run is treated as finished once the Execute button is enabled again, the shown
        ' command has a start time, and either the shown command is new or the previous one has an
        ' end time.
        Pump(Function() CType(Member(sql, "ExecuteToolStripButton"), ToolStripButton).Enabled AndAlso
                 CType(Member(sql, "DisplayedCommand"), DataSourceTextCommand).ExecutionStart <> Nothing AndAlso
                 (Member(sql, "DisplayedCommand") IsNot before OrElse CType(before, DataSourceTextCommand).ExecutionEnd <> Nothing))
        Return CType(Member(sql, "DisplayedCommand"), DataSourceTextCommand)
    End Function

    ' A SELECT shows its rows in the grid; a faulty statement run next shows its error and
    ' is kept as a new command, while the first run keeps its rows.
    <Test>
    Public Sub RunShowsRowsThenAnErrorAndKeepsBothRuns()
        Dim db As String = NewDatabase(True, 3)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            ' Declared outside the lambda so the control found inside Answering is still available
            ' after it returns.
            Dim sql As SqlCommandControl = Nothing
            ' Opening and running happen inside Answering because the first run against the server
            ' source prompts for a password.
            Answering(Sub()
                          EditorFormFactory.OpenDefaultEditor(New DataSourceTextCommand(Stored(t.Repository, ServerSource(db))))
                          sql = Hosted(Of SqlCommandControl)()
                          RunSql(sql, "select NAME from CUSTOMERS where CITY = 'Oslo' order by ID")
                      End Sub, "masterkey")
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(Member(sql, "ResultsDataGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            ' With three customers, IDs 1 and 3 are in Oslo, so the query returns two rows and row
            ' index 1 holds Name3.
            Assert.AreEqual(2, grid.RowCount)
            Assert.AreEqual("Name3", grid(1, "NAME"))
            Dim first As DataSourceTextCommand = CType(Member(sql, "DisplayedCommand"), DataSourceTextCommand)
            Assert.AreEqual("select NAME from CUSTOMERS where CITY = 'Oslo' order by ID", first.Description)

            ' A statement naming a missing table fails; the run is kept as a separate command
            ' carrying the error text and no result.
            Dim failed As DataSourceTextCommand = RunSql(sql, "select * from NO_SUCH_TABLE")
            Assert.AreNotSame(first, failed)
            StringAssert.Contains("NO_SUCH_TABLE", failed.ErrorText)
            StringAssert.Contains("NO_SUCH_TABLE", CType(Member(sql, "ErrorRichTextBox"), RichTextBox).Text)
            Assert.IsNull(failed.Result)
            ' Going back shows the first command again, with its two rows still in the grid.
            CType(Member(sql, "BackToolStripButton"), ToolStripButton).PerformClick()
            Assert.AreSame(first, Member(sql, "DisplayedCommand"))
            Assert.AreEqual(2, grid.RowCount)
            Dim box As RichTextBox = CType(Member(sql, "CommandRichTextBox"), RichTextBox)
            ' Position 7 is just after "select " (seven characters), so the dropped name is
            ' inserted there, quoted, giving the text checked below.
            box.SelectionStart = 7
            Dim dragged As New DataObject(New AnsiMetaDataObject With {.Object = "Order Lines"})
            Run(sql, "CommandRichTextBox_DragDrop", box, New DragEventArgs(dragged, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            StringAssert.StartsWith("select ""Order Lines""NAME from", box.Text)
            ' A character that starts an identifier is highlighted, not looped on.
            box.Text = "select " & Chr(128) & " from CUSTOMERS"
            ' The assertion only holds if setting the text returned, with the rest of the
            ' statement intact.
            StringAssert.EndsWith("CUSTOMERS", box.Text)
            ' Both runs are read back from storage: the first with its two rows, the failed one
            ' with the same error text.
            t.Repository.ClearCache()
            Assert.AreEqual(2, CType(t.Repository.GetObject(first.Identifier), DataSourceTextCommand).Result.Rows.Count)
            Assert.AreEqual(failed.ErrorText, CType(t.Repository.GetObject(failed.Identifier), DataSourceTextCommand).ErrorText)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' A saved command reopens from the repository file with its text and rows, and its
    ' result alone opens in the plain grid.
    <Test>
    Public Sub SavedCommandReopensWithItsRows()
        Dim db As String = NewDatabase(False, 3)
        Using t As TestRepository = NewRepository()
            ' The command is run and saved before the main window starts, so the editor must show
            ' text and rows restored from the repository file alone.
            Dim cmd As New DataSourceTextCommand(Stored(t.Repository, New FirebirdEmbeddedDataSource(db)), "select * from CUSTOMERS")
            cmd.Repository = t.Repository
            cmd.Execute()
            cmd.Persist()
            t.Repository.ReleaseDataSource()
            Dim f As MainForm = StartProgram(t.FileName)
            Dim rep As Repository = Repository.DefaultRepository
            Dim host As Form = EditorFormFactory.OpenDefaultEditor(rep, cmd.CreateHandle)
            Dim sql As SqlCommandControl = host.Controls.OfType(Of SqlCommandControl).First
            Assert.AreEqual("select * from CUSTOMERS", CType(Member(sql, "CommandRichTextBox"), RichTextBox).Text)
            Assert.AreEqual(3, CType(Member(sql, "ResultsDataGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid).RowCount)
            ' The command's result container is opened by itself and shows the same three rows in
            ' a plain grid.
            Dim result As RepositoryObject = CType(rep.GetObject(cmd.Identifier), DataSourceTextCommand).ResultContainer
            Dim plain As Form = EditorFormFactory.OpenDefaultEditor(result)
            Assert.AreEqual(3, CType(Member(plain.Controls(0), "Grid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid).RowCount)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' The SQL text keeps the height the splitter gave it when the command opens again.
    <Test>
    Public Sub SqlTextHeightComesBackWithTheCommand()
        Dim db As String = NewDatabase(False, 1)
        Using t As TestRepository = NewRepository()
            Dim cmd As New DataSourceTextCommand(Stored(t.Repository, New FirebirdEmbeddedDataSource(db)), "select * from CUSTOMERS")
            cmd.Repository = t.Repository
            cmd.Persist()
            Dim f As MainForm = StartProgram(t.FileName)
            Dim host As Form = EditorFormFactory.OpenDefaultEditor(Repository.DefaultRepository, cmd.CreateHandle)
            ' Setting Height directly gives the text box the height a splitter drag would; closing
            ' the host must then keep it with the command.
            CType(Member(host.Controls(0), "CommandRichTextBox"), RichTextBox).Height = 200
            host.Close()
            host = EditorFormFactory.OpenDefaultEditor(Repository.DefaultRepository, cmd.CreateHandle)
            Assert.AreEqual(200, CType(Member(host.Controls(0), "CommandRichTextBox"), RichTextBox).Height)
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' Map and Execute re-runs a command against the target chosen for its source and keeps
    ' the copy; Execute runs it again on its own source.
    <Test>
    Public Sub MapAndExecuteRunsOnTheChosenSource()
        ' The embedded database has 3 customers and the server database 5, so the row count of a
        ' run shows which source it ran on.
        Dim emb As String = NewDatabase(False, 3), srv As String = NewDatabase(True, 5)
        Using t As TestRepository = NewRepository()
            Dim server As FirebirdDataSource = Stored(t.Repository, ServerSource(srv))
            Dim cmd As New DataSourceTextCommand(Stored(t.Repository, New FirebirdEmbeddedDataSource(emb)), "select * from CUSTOMERS")
            cmd.Repository = t.Repository
            cmd.Execute()
            cmd.Persist()
            Dim f As MainForm = StartProgram(t.FileName)
            Dim rhc As New RepositoryObjectHandleCollection
            rhc.Add(cmd.CreateHandle)
            ' With False the mapping form waits for a target to be chosen and Execute to be
            ' clicked; the form built later with True shows a Result tab without either step.
            Dim map As New RepositoryObjectMappingForm(t.Repository, rhc, False)
            map.Show()
            Dim tabs As TabControl = CType(Member(map, "MappingTabControl"), TabControl)
            tabs.SelectedIndex = 1
            ' Both stored sources must be loaded into the target list before one can be picked.
            Pump(Function() CType(Member(tabs.TabPages(1).Controls(0), "TargetDataSourceComboBox"), ComboBox).Items.Count = 2)
            Dim target As ComboBox = CType(Member(tabs.TabPages(1).Controls(0), "TargetDataSourceComboBox"), ComboBox)
            ' The target is found by Equals rather than by reference, since the combo box may hold
            ' other instances describing the same source.
            target.SelectedItem = target.Items.Cast(Of DataSource).First(Function(d) d.Equals(server))
            Answering(Sub()
                          CType(Member(map, "ExecuteButton"), Button).PerformClick()
                          Pump(Function() tabs.TabPages.Cast(Of TabPage).Any(Function(p) p.Text = "Result"))
                      End Sub, "masterkey")
            Dim copies As RepositoryObjectHandleCollection = CType(Run(map, "lastExecutionResults"), RepositoryObjectHandleCollection)
            Dim copy As DataSourceTextCommand = CType(t.Repository.GetObject(copies(0)), DataSourceTextCommand)
            ' The copy has its own identifier, so the original command is left unchanged while the
            ' copy points at the server source.
            Assert.AreNotEqual(cmd.Identifier, copy.Identifier)
            Assert.IsTrue(server.Equals(copy.DataSource))
            ' Five rows prove the copy ran against the server database, not the embedded one.
            Assert.AreEqual(5, copy.Result.Rows.Count)
            map.Close()

            Dim again As New RepositoryObjectMappingForm(t.Repository, rhc, True)
            again.Show()
            Pump(Function() CType(Member(again, "MappingTabControl"), TabControl).TabPages.Cast(Of TabPage).Any(Function(p) p.Text = "Result"))
            Dim rerun As DataSourceTextCommand = CType(t.Repository.GetObject(CType(Run(again, "lastExecutionResults"), RepositoryObjectHandleCollection)(0)), DataSourceTextCommand)
            ' Three rows prove this run used the command's own embedded source.
            Assert.AreEqual(3, rerun.Result.Rows.Count)
            again.Close()
            CloseAll(f)
        End Using
        DeleteDatabases(emb, srv)
    End Sub

    ' Equals compares only the parts a kind's capability interfaces give it: the password cache,
    ' the schema cache and Map and Execute all find sources by it.
    <Test>
    Public Sub EqualsComparesTheCapabilityParts()
        Dim a As FirebirdDataSource = ServerSource("/d/x.fdb"), b As FirebirdDataSource = ServerSource("/d/x.fdb")
        ' The addresses differ only in case and the charset differs, yet the sources are equal, so
        ' neither affects Equals; username, database and port each do.
        a.NetworkLocation.Address = "dbhost" : b.NetworkLocation.Address = "DBHOST"
        b.Charset = "NONE"
        Assert.IsTrue(a.Equals(b))
        b.Username = "OTHER"
        Assert.IsFalse(a.Equals(b))
        b = ServerSource("/d/y.fdb")
        b.NetworkLocation.Address = "dbhost"
        Assert.IsFalse(a.Equals(b))
        b.Database = "/d/x.fdb" : b.NetworkLocation.Port = "3051"
        Assert.IsFalse(a.Equals(b))
        ' A server source and an embedded source on the same file path are never equal.
        Assert.IsFalse(a.Equals(New FirebirdEmbeddedDataSource("/d/x.fdb")))

        Dim s1 As New SqlServerDataSource, s2 As New SqlServerDataSource
        s1.UseIntegratedSecurity = True : s2.UseIntegratedSecurity = True
        s1.Username = "ann" : s2.Username = "bob"
        ' With integrated security the usernames are ignored, so the two are equal; without it,
        ' differing usernames make them unequal.
        Assert.IsTrue(s1.Equals(s2))
        s1.UseIntegratedSecurity = False : s2.UseIntegratedSecurity = False
        Assert.IsFalse(s1.Equals(s2))
        ' Even with matching usernames, a differing catalog keeps the SQL Server sources apart.
        s2.Username = "ann" : s2.Catalog = "sales"
        Assert.IsFalse(s1.Equals(s2))

        Dim o1 As New OracleDataSource, o2 As New OracleDataSource
        o1.Username = "SCOTT" : o2.Username = "SCOTT"
        o1.Database = "ORCL" : o2.Database = "TEST"
        ' Same user but a different database makes the Oracle sources unequal.
        Assert.IsFalse(o1.Equals(o2))
    End Sub

    ' ToString names the kind and the parts its capability interfaces give it.
    <Test>
    Public Sub ToStringShowsTheCapabilityParts()
        ' The form is "Kind: address.database as user"; the embedded kind shows only its file
        ' path.
        Assert.AreEqual("Firebird: 127.0.0.1./d/x.fdb as SYSDBA", ServerSource("/d/x.fdb").ToString)
        Assert.AreEqual("Firebird Embedded: /d/x.fdb", New FirebirdEmbeddedDataSource("/d/x.fdb").ToString)
        Dim o As New OracleDataSource
        o.Database = "ORCL" : o.Username = "SCOTT"
        Assert.AreEqual("Oracle: ORCL.SCOTT as SCOTT", o.ToString)
        Dim s As New SqlServerDataSource
        s.NetworkLocation.Address = "db1" : s.Catalog = "sales" : s.Username = "ann" : s.UseIntegratedSecurity = True
        ' Only the ending is checked; with integrated security the text shows "using integrated
        ' security" instead of a user.
        StringAssert.EndsWith(": db1.sales using integrated security", s.ToString)
    End Sub

    ' The password a user gives is kept for every equal source in the session, and a source that
    ' differs is asked for its own.
    <Test>
    Public Sub PasswordIsAskedOncePerEqualSource()
        Dim db As String = NewDatabase(True, 1)
        Using t As TestRepository = NewRepository()
            Dim f As MainForm = StartProgram(t.FileName)
            Dim said As List(Of String) = Answering(Sub()
                                                        ' The second source equals the first, so it reuses
                                                        ' the cached password; "localhost" differs from the
                                                        ' numeric address, so the third source is a
                                                        ' different source and prompts again, making two
                                                        ' prompts in all.
                                                        ServerSource(db).AccessFactory.VerifyConnection()
                                                        ServerSource(db).AccessFactory.VerifyConnection()
                                                        Dim other As FirebirdDataSource = ServerSource(db)
                                                        other.NetworkLocation.Address = "localhost"
                                                        other.AccessFactory.VerifyConnection()
                                                    End Sub, "masterkey", "masterkey")
            Assert.AreEqual(2, said.Count)
            StringAssert.Contains("localhost", said(1))
            CloseAll(f)
        End Using
        DeleteDatabases(db)
    End Sub

    ' Names that are not plain identifiers are quoted in the dialect; plain and quoted ones and the
    ' all-columns star stay as they are.
    <Test>
    Public Sub IdentifiersAreQuotedOnlyWhenNeeded()
        Dim d As SqlDialect = New FirebirdEmbeddedDataSource().LanguageFactory
        Dim col As New AnsiMetaDataObject With {.Schema = "sales", .Object = "Order Lines", .Column = "2nd"}
        ' The plain schema name stays bare, while the name containing a space and the column
        ' starting with a digit are both quoted.
        Assert.AreEqual("sales.""Order Lines"".""2nd""", col.ToString(d))
        ' A name already in quotes is returned unchanged, and letters, digits, "_", "$" and "#"
        ' count as a plain identifier needing no quotes.
        Assert.AreEqual("""Order Lines""", d.QuoteIdentifier("""Order Lines"""))
        Assert.AreEqual("A_1$#", d.QuoteIdentifier("A_1$#"))
        Assert.AreEqual("*", d.QuoteColumnIdentifier("*"))
        ' A name that is only spaces yields Nothing rather than a quoted blank.
        Assert.IsNull(d.QuoteIdentifier("  "))
        Assert.AreEqual("t.""Unit Price""", d.AliasedColumn("Unit Price", "t"))
    End Sub

    ' Firebird binds parameters by position: each value gets a "?" mark in the text and an
    ' "@"-named parameter, and a null value becomes "is null" with no mark.
    <Test>
    Public Sub FirebirdParametersBindInTextOrder()
        ' Four customers: IDs 2 and 4 are in Rome, 1 and 3 in Oslo, so ID > 2 with CITY Rome or
        ' Paris leaves only ID 4.
        Dim db As String = NewDatabase(False, 4)
        Dim acc As DataAccessFactory = New FirebirdEmbeddedDataSource(db).AccessFactory
        ' CObj passes the value as Object, so the parameter is built from the boxed integer.
        Dim lower As DataAccessFactory.ParameterPlaceholder = acc.NewParameterValue(CObj(2))
        Dim cities As DataAccessFactory.SqlFragment = acc.CreateINSqlFragment("CITY", {"Rome", "Paris"})
        Assert.AreEqual("?", lower.CommandToken)
        StringAssert.StartsWith("@p", lower.DataParameter.ParameterName)
        Assert.AreEqual("CITY = ? or CITY = ?", cities.fragment)
        ' The placeholder collection lists lower first and then the city parameters, matching the
        ' order of the "?" marks in the text, because Firebird binds them by position.
        Dim rows As DataSet = acc.ExecuteCommand("select ID from CUSTOMERS where ID > " & lower.CommandToken & " and (" & cities.fragment & ")",
                                                  acc.ParamList(New DataAccessFactory.ParameterPlaceholderCollection(
                                                      New DataAccessFactory.ParameterPlaceholderCollection From {lower}, cities.paramList)))
        Assert.AreEqual({4}, rows.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray)

        ' CStr(Nothing) gives a null string, which turns the condition into "is null" with no
        ' parameter mark.
        Dim none As DataAccessFactory.ParameterPlaceholder = acc.NewParameterValue(CStr(Nothing))
        Assert.AreEqual("(CITY is null)", acc.DataSource.LanguageFactory.IsNullOrEqualsValue("CITY", none))
        Assert.AreEqual("(CITY = ?)", acc.DataSource.LanguageFactory.IsNullOrEqualsValue("CITY", cities.paramList(0)))
        ' Stripping the marks removes each "?", leaving the rest of the text as it was.
        Assert.AreEqual("a = , b = ", acc.StripParameterPlacemarkers("a = ?, b = ?"))
        DeleteDatabases(db)
    End Sub
End Class
