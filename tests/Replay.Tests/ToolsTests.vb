Imports System.IO
Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Database creation, the byte viewer, the metadata explorers, the driver preferences and the
''' installer's activation step. Nothing here sends the licence
''' forms' requests to the vendor.
''' </summary>
<TestFixture>
Public Class ToolsTests

    Private _folder As String

    <SetUp>
    Public Sub MakeFolder()
        _folder = Path.Combine(Path.GetTempPath(), "replay-tools-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(_folder)
    End Sub

    <TearDown>
    Public Sub RemoveFolder()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Close()
        Next
        FbConnection.ClearAllPools()
        Directory.Delete(_folder, True)
    End Sub

#Region " Helpers "

    ''' <summary>Runs the action; the first window it opens is handed to onOpen, then closed.</summary>
    Private Shared Function CloseModal(ByVal action As Action, Optional ByVal onOpen As Action(Of Form) = Nothing) As Form
        Dim before As Form() = Application.OpenForms.Cast(Of Form).ToArray
        Dim seen As Form = Nothing
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                seen = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) Not before.Contains(f))
                                If seen Is Nothing Then Return
                                tm.Stop()
                                If onOpen IsNot Nothing Then onOpen(seen)
                                seen.Close()
                            End Sub
        tm.Start()
        action()
        tm.Dispose()
        Return seen
    End Function

    ''' <summary>A new Firebird embedded file holding the table PEOPLE.</summary>
    Private Function NewDatabase() As FirebirdEmbeddedDataSource
        Dim ds As New FirebirdEmbeddedDataSource(Path.Combine(_folder, "people.fdb"))
        FbConnection.CreateDatabase(ds.ConnectionString(DataSource.DriverTypeNative), 4096, True, True)
        Using cn As New FbConnection(ds.ConnectionString(DataSource.DriverTypeNative))
            cn.Open()
            Using cmd As New FbCommand("create table PEOPLE (ID integer, NAME varchar(20))", cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>The text a byte viewer shows.</summary>
    Private Shared Function ViewerText(ByVal host As Form) As String
        Dim uc As ByteViewerUserControl = host.Controls.OfType(Of ByteViewerUserControl).Single
        Return uc.Controls.OfType(Of ByteViewer).Single.Controls(0).Text
    End Function

    Private Shared Function LogoFile() As String
        Return LicensingTestAction.fullFilename("Logo64.jpg")
    End Function

#End Region

#Region " Database creation "

    ' OK creates the embedded database and opens the editor for its new data source.
    <Test>
    Public Sub CreateFirebirdDatabaseMakesTheFileAndItsDataSource()
        Dim file As String = Path.Combine(_folder, "made.fdb")
        Dim f As New CreateDatabaseFirebirdForm
        f.Show()
        CType(Member(f, "DatabaseTextBox"), TextBox).Text = file
        CType(Member(f, "FormOKButton"), Button).PerformClick()

        Assert.IsTrue(f.IsDisposed)
        Using cn As New FbConnection(New FirebirdEmbeddedDataSource(file).ConnectionString(DataSource.DriverTypeNative))
            cn.Open()
            Using cmd As New FbCommand("select MON$PAGE_SIZE from MON$DATABASE", cn)
                Assert.AreEqual(4096, CInt(cmd.ExecuteScalar()))
            End Using
        End Using
        Dim editor As Form = OpenForm("Edit Data Source")
        Assert.AreEqual(file, CType(Member(editor, "FilenameTextBox"), TextBox).Text)
    End Sub

    ' Declining the overwrite prompt keeps the existing database and the dialog.
    <Test>
    Public Sub DecliningOverwriteKeepsTheExistingDatabase()
        Dim ds As FirebirdEmbeddedDataSource = NewDatabase()
        Dim f As New CreateDatabaseFirebirdForm
        f.Show()
        CType(Member(f, "DatabaseTextBox"), TextBox).Text = ds.DataSourcePath.Path
        Dim prompt As Form = CloseModal(Sub() CType(Member(f, "FormOKButton"), Button).PerformClick())

        Assert.AreEqual("Overwrite?", prompt.Text)
        Assert.IsFalse(f.IsDisposed)
        Using cn As New FbConnection(ds.ConnectionString(DataSource.DriverTypeNative))
            cn.Open()
            Using cmd As New FbCommand("select count(*) from PEOPLE", cn)
                Assert.AreEqual(0, CInt(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub

    ' The SQL Server source stays behind the Community Edition check.
    <Test>
    Public Sub CreateSqlServerDatabaseStopsAtTheCommunityEditionCheck()
        Dim f As New CreateDatabaseSqlServerForm
        f.Show()
        CType(Member(f, "DatabaseTextBox"), TextBox).Text = "sales"
        Dim message As Form = CloseModal(Sub() CType(Member(f, "FormOKButton"), Button).PerformClick())

        Assert.AreEqual("Creation Error", message.Text)
        Assert.AreEqual("sales_data", CType(Member(Member(f, "SqlServerDataFileSpecUserControl"), "NameTextBox"), TextBox).Text)
        Assert.Throws(Of CommunityEditionException)(Sub() SqlServerDatabaseBuilder.CreateDatabase(New SqlServerDataSource, "sales",
            SqlServerDatabaseBuilder.CreateFilespec("sales", _folder, SqlServerDatabaseBuilder.FileType.Data),
            SqlServerDatabaseBuilder.CreateFilespec("sales", _folder, SqlServerDatabaseBuilder.FileType.Log)))
    End Sub

#End Region

#Region " Byte viewer "

    ' Tools > File Viewer shows a file's bytes, in each display type.
    <Test>
    Public Sub FileViewerShowsTheBytesInTheChosenDisplayType()
        Dim file As String = Path.Combine(_folder, "sample.bin")
        IO.File.WriteAllBytes(file, New Byte() {72, 105, 33, 0, 255})
        ByteViewerUserControl.ShowSimpleForm(file)
        Dim host As Form = OpenForm(file)

        StringAssert.StartsWith("00000000  48 69 21 00 FF", ViewerText(host))
        Dim uc As ByteViewerUserControl = host.Controls.OfType(Of ByteViewerUserControl).Single
        Dim modes As ToolStripItemCollection = CType(Member(uc, "DisplayTypeToolStripDropDownButton"), ToolStripDropDownButton).DropDownItems
        Assert.AreEqual(New String() {"Hexdump", "Ansi", "Unicode", "Auto"}, modes.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray)
        modes(1).PerformClick()
        StringAssert.StartsWith("Hi!", ViewerText(host))
    End Sub

    ' From a byte-array grid column: the cell's bytes, titled by the column; a null blanks it.
    <Test>
    Public Sub ByteColumnViewerShowsTheCellOrNothingForNull()
        Dim t As New DataTable
        t.Columns.Add("PHOTO", GetType(Byte()))
        t.Rows.Add(New Byte() {1, 2})
        t.Rows.Add(DBNull.Value)

        ByteViewerUserControl.ShowSimpleForm(t.Rows(0), t.Columns(0), Nothing)
        Dim host As Form = OpenForm("PHOTO")
        StringAssert.StartsWith("00000000  01 02", ViewerText(host))
        host.Controls.OfType(Of ByteViewerUserControl).Single.PopulateViewer(t.Rows(1), t.Columns(0))
        Assert.AreEqual("", ViewerText(host))
    End Sub

#End Region

#Region " Metadata explorers "

    ' F1's ADO browser lists the driver's schema collections and shows the one chosen.
    <Test>
    Public Sub AdoMetadataBrowserShowsTheFirebirdTables()
        Dim b As New ADOMetadataBrowser(NewDatabase())
        b.Show()
        Assert.AreEqual("Native", CType(Member(b, "DriverTypeComboBox"), ComboBox).SelectedItem)
        Dim list As ListBox = CType(Member(b, "MetaDataListBox"), ListBox)
        list.SelectedItem = "Tables"

        Dim tables As DataTable = CType(CType(Member(b, "Grid"), DataGridView).DataSource, DataTable)
        Assert.IsTrue(tables.Rows.Cast(Of DataRow).Any(Function(r) CStr(r("TABLE_NAME")) = "PEOPLE"))
    End Sub

    ' The OLE explorer gets no connection string past the Community Edition check: nothing listed.
    <Test>
    Public Sub OleExplorerListsNothingForAGatedSource()
        Dim ds As New AccessDataSource
        ds.Description = "Access"
        Dim o As New OleExplorer(ds)
        ' The form is new too, so the Community Edition message is picked as the modal one.
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)?.Close()
        tm.Start()
        o.Show()
        tm.Dispose()
        Assert.AreEqual(0, CType(Member(o, "SchemaRequestTypeListBox"), ListBox).Items.Count)
        Assert.IsFalse(o.Text.Contains("(Access)"))
    End Sub

#End Region

#Region " Connection options "

    ''' <summary>Shows the options, types rows into the grid's new-row line as the user does,
    ''' leaving the last cell's edit open, then clicks the button.</summary>
    Private Shared Sub EditOptions(ByVal button As String, ByVal ParamArray rows As String()())
        Dim f As New PlatformCapabilitiesForm
        f.Show()
        Dim grid As DataGridView = CType(Member(f, "RestrictionsGrid"), DataGridView)
        For Each row As String() In rows
            grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells(0)
            For i As Integer = 0 To row.Length - 1
                grid.CurrentCell = grid.CurrentRow.Cells(i)
                grid.BeginEdit(True)
                grid.EditingControl.Text = row(i)
            Next
        Next
        CType(Member(f, button), Button).Select()
        CType(Member(f, button), Button).PerformClick()
    End Sub

    ' OK keeps the row being added, and the driver manager then allows only its driver.
    <Test>
    Public Sub ConnectionOptionsRestrictTheDriversChosen()
        Dim ds As New FirebirdEmbeddedDataSource(Path.Combine(_folder, "x.fdb"))
        Try
            EditOptions("FormOKButton", {"Firebird", "any", DataSource.DriverTypeOle, "Provider"})
            Assert.AreEqual("Provider", PlatformDriverManager.PlatformDriverName(ds, DataSource.DriverTypeOle))
            Assert.IsNull(PlatformDriverManager.PlatformDriverName(ds, DataSource.DriverTypeNative))
            Assert.IsNull(ds.AccessFactory())
        Finally
            PlatformDriverManager.PlatformCapabilities = New PlatformManagerDataSet
        End Try
        Assert.IsInstanceOf(Of NativeFirebirdDataAccessFactory)(ds.AccessFactory())
    End Sub

    ' Cancel drops the edits.
    <Test>
    Public Sub ConnectionOptionsCancelKeepsTheSettings()
        Dim before As PlatformManagerDataSet = PlatformDriverManager.PlatformCapabilities
        Dim rows As Integer = before.DriverRestrictions.Count
        EditOptions("FormCancelButton", {"Firebird", "any", DataSource.DriverTypeOle, "Provider"})
        Assert.AreSame(before, PlatformDriverManager.PlatformCapabilities)
        Assert.AreEqual(rows, before.DriverRestrictions.Count)
    End Sub

    ' The choice is kept in My.Settings with the other application properties: exactly the rows
    ' typed, and a row typed into the options reopened is added to them.
    <Test>
    Public Sub ConnectionOptionsAreKeptInTheUserSettings()
        Try
            EditOptions("FormOKButton", {"Firebird", "any", DataSource.DriverTypeNative, "Client"}, {"Oracle", "any", DataSource.DriverTypeOle, "Provider"})
            ApplicationProperties.Save()
            PlatformDriverManager.PlatformCapabilities = New PlatformManagerDataSet
            ApplicationProperties.Load()
            EditOptions("FormOKButton", {"Bogus", "junk", DataSource.DriverTypeOle, "Other"})
            Dim ds As New FirebirdEmbeddedDataSource(Path.Combine(_folder, "x.fdb"))
            Assert.AreEqual("Client", PlatformDriverManager.PlatformDriverName(ds, DataSource.DriverTypeNative))
            Assert.AreEqual("Firebird Client,Oracle Provider,Bogus Other", String.Join(",", PlatformDriverManager.PlatformCapabilities.DriverRestrictions.Cast(Of PlatformManagerDataSet.DriverRestrictionsRow).Select(Function(r) r.SourceType & " " & r.DriverName)))
        Finally
            PlatformDriverManager.PlatformCapabilities = New PlatformManagerDataSet
            ApplicationProperties.Save()
        End Try
    End Sub

#End Region

#Region " Installer action "

    ' The install draws the logo, asks for activation and, cancelled, aborts
    ' without writing Preferences.ini; the uninstall removes the logo again.
    <Test>
    Public Sub CancelledActivationAbortsTheInstallAndUninstallCleansUp()
        Dim action As New LicensingTestAction
        Dim licence As String = Nothing
        Dim ex As Exception = Nothing
        Dim dialog As Form = CloseModal(Sub() ex = Assert.Throws(Of Configuration.Install.InstallException)(Sub() action.Install(New Hashtable)),
                                        Sub(d) licence = CType(Member(d, "LicenseRichTextBox"), RichTextBox).Text)

        Assert.AreEqual("Activation Required", dialog.Text)
        StringAssert.StartsWith("Replay Community Edition Licence Agreement", licence)
        Assert.AreEqual("Activation cancelled", ex.Message)
        Assert.IsTrue(File.Exists(LogoFile()))
        Assert.IsFalse(File.Exists(LicensingTestAction.fullFilename("Preferences.ini")))

        action.Uninstall(New Hashtable)
        Assert.IsFalse(File.Exists(LogoFile()))
    End Sub

    ' OK needs "I Agree" and a key of five groups of five that is not the example.
    <Test>
    Public Sub ActivationOkNeedsAgreementAndAWellFormedKey()
        Dim f As New LicensingForm
        f.Show()
        Dim ok As Button = CType(Member(f, "FormOKButton"), Button)
        Dim key As TextBox = CType(Member(f, "KeyTextBox"), TextBox)
        CType(Member(f, "AgreeRadioButton"), RadioButton).Checked = True
        Assert.IsFalse(ok.Enabled, "example key")
        key.Text = "ABCDE-FGHIJ-KLMNO-PQRST-UVWX"
        Assert.IsFalse(ok.Enabled, "short group")
        key.Text = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"
        Assert.IsTrue(ok.Enabled)
        CType(Member(f, "DontAgreeRadioButton"), RadioButton).Checked = True
        Assert.IsFalse(ok.Enabled, "not agreed")
    End Sub

    ' Get License opens the key request form (its OK, which asks the vendor, isn't run).
    <Test>
    Public Sub GetLicenseOpensTheKeyRequestForm()
        Dim f As New LicensingForm
        f.Show()
        Dim link As LinkLabel = CType(Member(f, "GetLicenseLinkLabel"), LinkLabel)
        Dim raise As MethodInfo = GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim request As Form = CloseModal(Sub() raise.Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))}))
        Assert.AreEqual("Community Edition registration", request.Text)
    End Sub

#End Region

End Class
