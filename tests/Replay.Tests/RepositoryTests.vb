Imports System.IO
Imports System.Reflection

''' <summary>
''' NUnit tests that drive the repository both through its API and through its Windows Forms
''' windows. They cover creating, reopening, deleting, exporting, encrypting and searching stored
''' objects. Each test builds its objects in a throwaway TestRepository. It then either calls
''' repository methods or shows a form and works its controls, using the private helpers below: Host
''' shows a control, Find locates a child control, PressKey sends a key and Run invokes non-public
''' handlers. Repository.PasswordProvider and RepositoryMostRecentConnections are shared across
''' tests, so SetUp and TearDown swap the provider, and tests that touch the recent list remove
''' their entries again in Finally blocks.
''' </summary>
<TestFixture>
Public Class RepositoryTests

    ''' <summary>
    ''' Holds the shared provider that was in place before each test, so TearDown can put it back.
    ''' </summary>
    Private _provider As IPasswordProvider

    ' Passphrases the tests make are known to the repository; any other is not given.
    <SetUp>
    Public Sub NoPasswordGiven()
        ' The provider is saved before it is replaced; without this, TearDown would have nothing
        ' to restore, and later tests would inherit FixedPassword(Nothing).
        _provider = Repository.PasswordProvider
        Repository.PasswordProvider = New FixedPassword(Nothing)
    End Sub

    <TearDown>
    Public Sub RestorePasswordProvider()
        ' Runs after every test, including failed ones, so no test's FixedPassword outlives it.
        Repository.PasswordProvider = _provider
    End Sub

#Region " Jobs "

    ' A new Standard repository reopens from its file with what was stored.
    <Test>
    Public Sub CreatedRepositoryReopensWithItsObjects()
        Using t As New TestRepository
            Dim f As RepositoryFolder = t.NewFolder("Kept folder")
            ' The first connection is released before a second Repository is opened on the same
            ' file, so the folder must be read back from the file through a fresh connection.
            t.Repository.ReleaseDataSource()
            Dim reopened As Repository = StandardRepositoryFactory.OpenRepository(t.FileName)
            reopened.VerifyStructure()
            ' The identifier was assigned through the first connection; finding the same
            ' description under it proves the object was stored, not just cached.
            Assert.AreEqual("Kept folder", reopened.GetObject(f.Identifier).Description)
            ' The reopened instance is a separate connection from t.Repository, so it is released
            ' here on its own.
            reopened.ReleaseDataSource()
        End Using
    End Sub

    ' The Recent tab's Open connects to the repository listed there.
    <Test>
    Public Sub RecentTabOpensTheListedRepository()
        Using t As New TestRepository
            ' Making the data source most recent before the form is built gives the Recent tab an
            ' entry for it to list and open.
            RepositoryMostRecentConnections.MakeMostMRU(t.Repository.DataSource)
            Dim form As New RepositoryConnectionForm(RepositoryConnectionForm.OpeningTab.Recent)
            Try
                form.Show()
                ' Lets the shown form handle its pending messages before its controls are driven.
                Application.DoEvents()
                ' Open acts without any item being chosen here, so the test relies on the entry
                ' made most recent above.
                Find(Of Button)(form, "OpenConnectionButton").PerformClick()
                Assert.AreEqual(DialogResult.OK, form.DialogResult)
                Assert.AreEqual(t.Repository.DataSource, form.Repository.DataSource)
                form.Repository.ReleaseDataSource()
            Finally
                form.Dispose()
                ' The recent list is shared and outlives the test, so the entry is removed in
                ' Finally even when an assertion fails.
                RepositoryMostRecentConnections.Connections.Remove(t.Repository.DataSource)
            End Try
        End Using
    End Sub

    ' A file that isn't there, or isn't a repository, fails to open (the dialog then offers
    ' to create it), and creating it over the file gives a repository.
    <Test>
    Public Sub OpeningAFileThatIsNotARepositoryFails()
        Using t As New TestRepository
            Dim missing As String = Path.Combine(t.Folder, "missing.dwb")
            ' A path with no file fails when opening, before any structure check.
            Assert.Throws(Of FileNotFoundException)(Sub() StandardRepositoryFactory.OpenRepository(missing))
            Dim notRep As String = Path.Combine(t.Folder, "text.dwb")
            File.WriteAllText(notRep, "not a database")
            ' A file with arbitrary text opens without error; the contents are only checked by
            ' VerifyStructure.
            Dim rep As Repository = StandardRepositoryFactory.OpenRepository(notRep)
            ' The failure for a non-repository file surfaces as ApplicationException from
            ' VerifyStructure.
            Assert.Throws(Of ApplicationException)(Sub() rep.VerifyStructure())
            ' The factory creates the repository on the path that already holds the text file.
            rep = New StandardRepositoryFactory(notRep).CreateRepository()
            rep.VerifyStructure()
            rep.ReleaseDataSource()
        End Using
    End Sub

    ' The Delete key in the Recent list forgets the selected repository.
    <Test>
    Public Sub DeleteKeyForgetsARecentRepository()
        Using t As New TestRepository
            Dim ds As DataSource = t.Repository.DataSource
            RepositoryMostRecentConnections.MakeMostMRU(ds)
            Dim form As New RepositoryConnectionForm(RepositoryConnectionForm.OpeningTab.Recent)
            Try
                form.Show()
                Application.DoEvents()
                Dim lv As ListView = Find(Of ListView)(form, "ConnectionsMRUListView")
                ' The count is taken before the key press so the assertion can expect exactly one
                ' item fewer.
                Dim count As Integer = lv.Items.Count
                lv.Items(0).Selected = True
                PressKey(lv, Keys.Delete)
                Assert.AreEqual(count - 1, lv.Items.Count)
                ' The entry must be gone from the shared list itself, not only from the ListView.
                Assert.AreEqual(-1, RepositoryMostRecentConnections.Connections.IndexOf(ds))
            Finally
                form.Dispose()
                ' The Contains guard is needed because a passing run has already removed the
                ' entry.
                If RepositoryMostRecentConnections.Connections.Contains(ds) Then RepositoryMostRecentConnections.Connections.Remove(ds)
            End Try
        End Using
    End Sub

    ' A .dwb named on the command line opens, with its windows.
    <Test>
    Public Sub FileOnTheCommandLineOpens()
        Using t As New TestRepository
            ' The favorites folder is stored before the program starts, so a window for it can be
            ' opened at startup.
            UserFavoritesFolder.Folder(t.Repository).Persist()
            Dim main As MainForm = StartProgram(t.FileName)
            Try
                Assert.AreEqual(t.Repository.Description, main.Text)
                ' The comparison is against an array, so the child windows must appear in exactly
                ' this order and number.
                Assert.AreEqual({"Recent Analysis", "Data Sources", UserFavoritesFolder.UserFavoritesDescription()}, main.MdiChildren.Select(Function(f) f.Text).ToArray())
            Finally
                main.Close()
                ' Clearing the shared main-window reference keeps the closed form from being seen
                ' by later tests.
                ApplicationInfo.MainMDIWindow = Nothing
            End Try
        End Using
    End Sub

    ' Exit keeps the windows' places in the repository, and the next start shows them
    ' again where they were.
    <Test>
    Public Sub ExitKeepsTheWindowsForTheNextStart()
        Using t As New TestRepository
            UserFavoritesFolder.Folder(t.Repository).Persist()
            Dim main As MainForm = StartProgram(t.FileName)
            ' The first child window is moved to a known point, (31, 17), that the second start
            ' must reproduce.
            main.MdiChildren(0).Location = New Drawing.Point(31, 17)
            ' Closing the main form is the exit step that stores the window places.
            main.Close()
            ' A second start on the same file must read the places back, so the moved window
            ' appears at (31, 17) again.
            main = StartProgram(t.FileName)
            Try
                Assert.IsTrue(main.MdiChildren(0).Visible)
                Assert.AreEqual(New Drawing.Point(31, 17), main.MdiChildren(0).Location)
            Finally
                main.Close()
                ApplicationInfo.MainMDIWindow = Nothing
            End Try
        End Using
    End Sub

    ' The export window lists the selection with what it refers to, transitively, and the
    ' export copies all of it into the other repository.
    <Test>
    Public Sub ExportCopiesTheSelectionWithWhatItRefersTo()
        Using t As New TestRepository, dest As New TestRepository
            Dim inner As RepositoryFolder = t.NewFolder("Inner")
            Dim middle As New RepositoryFolder("Middle", t.Repository)
            ' The folders form a chain, Outer to Middle to Inner, so Inner is reached only through
            ' two links.
            middle.Items.Add(inner.CreateHandle)
            middle.Persist()
            Dim outer As New RepositoryFolder("Outer", t.Repository)
            outer.Items.Add(middle.CreateHandle)
            outer.Persist()
            ' Only Outer is selected; Middle and Inner must be found by following references.
            Dim hands As New RepositoryObjectHandleCollection(outer.CreateHandle)
            Dim form As New RepositoryObjectExportForm(t.Repository, dest.Repository, hands)
            form.Show()
            Application.DoEvents()
            ' Three items are Outer plus the two folders it reaches transitively.
            Assert.AreEqual(3, Find(Of RepositoryFolderControl)(form, "FolderControl").Folder.Items.Count)
            form.Dispose()
            ' Export is called with the same one-handle selection the form was given.
            t.Repository.Export(hands, dest.Repository)
            Assert.AreEqual("Inner", dest.Repository.GetObject(inner.Identifier).Description)
            ' Exactly one object named Outer in the destination shows it was copied once and not
            ' duplicated.
            Assert.AreEqual(1, dest.Repository.CreateFolderForSearch("Description = Outer").Items.Count)
        End Using
    End Sub

    ' Delete Connection Details in the Data Sources window deletes the data source.
    <Test>
    Public Sub DeleteConnectionDetailsRemovesTheDataSource()
        Using t As New TestRepository
            ' The Firebird file is only named here; the test stores the data source's details, not
            ' a database.
            Dim ds As New FirebirdEmbeddedDataSource(Path.Combine(t.Folder, "sales.fdb"))
            ' The repository must be set before Persist, so the data source is stored in this
            ' repository.
            ds.Repository = t.Repository
            ds.Persist()
            Dim rfc As New RepositoryFolderControl(New AllDataSourceDocGenerator(t.Repository), False, True, False, False)
            Using f As Form = Host(rfc)
                ' The data source stored above is the only item the listing shows.
                Find(Of ListView)(rfc, "FolderListView").Items(0).Selected = True
                ' Invokes the menu handler directly, with no sender and empty arguments, as a menu
                ' click would.
                Run(rfc, "DeleteUnderlyingRepositoryObjectHandler", Nothing, EventArgs.Empty)
                Assert.AreEqual(0, rfc.Folder.Items.Count)
                Assert.IsNull(t.Repository.TryGetObject(ds.Identifier))
            End Using
        End Using
    End Sub

    ' Folder > New stores a new folder linked from nowhere.
    <Test>
    Public Sub NewFolderIsStored()
        Using t As New TestRepository
            ' Counts the open forms first, because creating the folder opens one more window that
            ' the test must close.
            Dim before As Integer = Application.OpenForms.Count
            Dim rf As RepositoryFolder = RepositoryFolderControl.CreateEditNewFolder()
            Assert.AreEqual("New Folder", t.Repository.GetObject(rf.Identifier).Description)
            Assert.AreEqual(1, t.Repository.CreateFolderForSearch("Type = Folder").Items.Count)
            ' The editor window opened by CreateEditNewFolder is the form at the old count's
            ' index.
            Assert.AreEqual(before + 1, Application.OpenForms.Count)
            ' Closing it keeps the window from staying open into later tests.
            Application.OpenForms(before).Close()
        End Using
    End Sub

    ' The favorites folder is made once per user, and then takes the default encryption.
    <Test>
    Public Sub FavoritesAreMadeOnceAndTakeTheDefaultEncryption()
        Using t As New TestRepository
            ' LastCreateTime serves as a marker: it changes only when the favorites folder is
            ' actually created.
            Dim created As Date = UserFavoritesFolder.LastCreateTime
            Dim fav As RepositoryFolder = UserFavoritesFolder.Folder(t.Repository)
            Assert.AreEqual(Environment.UserName & "Favorites", fav.Identifier)
            ' The first call creates the folder, so the marker moves.
            Assert.AreNotEqual(created, UserFavoritesFolder.LastCreateTime)
            created = UserFavoritesFolder.LastCreateTime
            ' A second call returns the same identifier without creating again, so the marker
            ' stays at the value just read.
            Assert.AreEqual(fav.Identifier, UserFavoritesFolder.Folder(t.Repository).Identifier)
            Assert.AreEqual(created, UserFavoritesFolder.LastCreateTime)
            ' The default encryption is set only after the folder exists, so the next call must
            ' change an existing folder's settings.
            t.Repository.DefaultEncryptionSettings = New EncryptionSettings(NewPassphrase(t.Repository, "pw"), CryptoProvider.AES)
            UserFavoritesFolder.ChangeEncryptionSettingsToDefault(t.Repository)
            Assert.IsFalse(t.Repository.GetEncryptionSettings(fav.CreateHandle).IsEmpty)
        End Using
    End Sub

    ' The Delete key removes a link from an editable folder, and Copy and Paste add it to
    ' another; both are stored.
    <Test>
    Public Sub LinksAreDeletedAndPastedInFolders()
        Using t As New TestRepository
            Dim item As RepositoryFolder = t.NewFolder("Item")
            Dim source As New RepositoryFolder("Source", t.Repository)
            source.Items.Add(item.CreateHandle)
            source.Persist()
            Dim target As RepositoryFolder = t.NewFolder("Target")
            Dim fromRfc As New RepositoryFolderControl(source, True, True, True, True)
            Dim toRfc As New RepositoryFolderControl(target, True, True, True, True)
            Using f1 As Form = Host(fromRfc), f2 As Form = Host(toRfc)
                Dim lv As ListView = Find(Of ListView)(fromRfc, "FolderListView")
                lv.Items(0).Selected = True
                ' Copy precedes the delete so the handle is already copied when the link is
                ' removed from the source.
                fromRfc.ClipboardCopy()
                toRfc.ClipboardPaste()
                ' The Delete key goes to the source list, whose first item is still selected.
                PressKey(lv, Keys.Delete)
            End Using
            ' Both folders are read back from the repository after their windows are disposed, so
            ' the changes must have been stored, not just shown.
            Assert.AreEqual(0, CType(t.Repository.GetObject(source.Identifier), RepositoryFolder).Items.Count)
            Assert.AreEqual(item.Identifier, CType(t.Repository.GetObject(target.Identifier), RepositoryFolder).Items(0).Identifier)
        End Using
    End Sub

    ' Rename > Rename renames the object and its link.
    <Test>
    Public Sub RenameRenamesTheObjectAndTheLink()
        Using t As New TestRepository
            Dim item As RepositoryFolder = t.NewFolder("Old name")
            Dim holder As New RepositoryFolder("Holder", t.Repository)
            holder.Items.Add(item.CreateHandle)
            holder.Persist()
            Dim rfc As New RepositoryFolderControl(holder, True, True, True, True)
            Using f As Form = Host(rfc)
                Find(Of ListView)(rfc, "FolderListView").Items(0).Selected = True
                ' The rename handler starts the label edit on the selected item.
                Run(rfc, "RenameUnderlyingRepositoryObjectHandler", Nothing, EventArgs.Empty)
                ' Ending the edit on item 0 with the text "New name" is what commits the rename.
                Run(rfc, "FolderListView_AfterRenameLabelEdit", Nothing, New LabelEditEventArgs(0, "New name"))
            End Using
            Assert.AreEqual("New name", t.Repository.GetObject(item.Identifier).Description)
            Assert.AreEqual("New name", CType(t.Repository.GetObject(holder.Identifier), RepositoryFolder).Items(0).Description)
            ' The quotes are needed because the value holds a space; exactly one match means the
            ' old name did not survive as a second object.
            Assert.AreEqual(1, t.Repository.CreateFolderForSearch("Description = ""New name""").Items.Count)
        End Using
    End Sub

    ' Delete Underlying Object is refused for an object another object refers to; the
    ' link stays and an "Other references" window lists the referrer.
    <Test>
    Public Sub DeleteOfAReferencedObjectOpensOtherReferences()
        Using t As New TestRepository
            Dim item As RepositoryFolder = t.NewFolder("Used")
            Dim chart As New DatasetChartRepositoryObject(t.Repository)
            ' The chart refers to the folder through its data handles, which, unlike the folder
            ' link below, blocks deletion.
            chart.DataObjectHandles.Add(item.CreateHandle)
            chart.Persist()
            Dim holder As New RepositoryFolder("Holder", t.Repository)
            holder.Items.Add(item.CreateHandle)
            holder.Persist()
            Dim rfc As New RepositoryFolderControl(holder, True, True, True, True)
            Using f As Form = Host(rfc)
                Find(Of ListView)(rfc, "FolderListView").Items(0).Selected = True
                Run(rfc, "DeleteUnderlyingRepositoryObjectHandler", Nothing, EventArgs.Empty)
                ' The refused delete opens a window; it is taken to be the last form opened.
                Dim others As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                Assert.AreEqual("Other references", others.Text)
                ' With an empty name, Find takes the first folder control in that window.
                Dim listed As RepositoryObjectHandleCollection = Find(Of RepositoryFolderControl)(others, "").Folder.Items
                ' The window is closed before the assertions so a failure cannot leave it open.
                others.Close()
                Assert.GreaterOrEqual(listed.IndexOf(chart.CreateHandle), 0)
                Assert.AreEqual(1, rfc.Folder.Items.Count)
            End Using
            Assert.IsNotNull(t.Repository.TryGetObject(item.Identifier))
        End Using
    End Sub

    ' Cleanup Deleted Items drops only the links whose object is gone.
    <Test>
    Public Sub CleanupDropsOnlyDeadLinks()
        Using t As New TestRepository
            Dim live As RepositoryFolder = t.NewFolder("Live")
            Dim dead As RepositoryFolder = t.NewFolder("Dead")
            Dim holder As New RepositoryFolder("Holder", t.Repository)
            holder.Items.Add(live.CreateHandle)
            holder.Items.Add(dead.CreateHandle)
            holder.Persist()
            ' Deleting through the repository leaves Holder's link in place but pointing at
            ' nothing, since a folder link does not keep an object.
            t.Repository.Delete(New RepositoryObjectHandleCollection(dead.CreateHandle))
            Dim rfc As New RepositoryFolderControl(holder, True, True, True, True)
            Using f As Form = Host(rfc)
                Dim lv As ListView = Find(Of ListView)(rfc, "FolderListView")
                ' Both links are selected, so the handler must itself tell the dead one from the
                ' live one.
                lv.Items(0).Selected = True
                lv.Items(1).Selected = True
                ' The handler is invoked directly with no sender, as its menu item would call it.
                Run(rfc, "DeleteDeadLinkHandler", Nothing, EventArgs.Empty)
            End Using
            ' The folder is read back from the repository after the window closes, so the result
            ' must have been stored.
            Dim items As RepositoryObjectHandleCollection = CType(t.Repository.GetObject(holder.Identifier), RepositoryFolder).Items
            Assert.AreEqual(1, items.Count)
            Assert.AreEqual(live.Identifier, items(0).Identifier)
        End Using
    End Sub

    ' The display columns kept in a folder window's memento are shown, with the values
    ' of the attributes they name; F5 reloads.
    <Test>
    Public Sub DisplayColumnsShowTheChosenAttributes()
        Using t As New TestRepository
            Dim item As RepositoryFolder = t.NewFolder("Item")
            Dim holder As New RepositoryFolder("Holder", t.Repository)
            holder.Items.Add(item.CreateHandle)
            holder.Persist()
            Dim rfc As New RepositoryFolderControl(holder, True, True, True, True)
            Using f As Form = Host(rfc)
                ' The columns are chosen by attribute name; "Type" becomes the first column and
                ' "Created Year" the second.
                Dim cols As New RepositoryFolderDisplayColumnCollection
                cols.Add(New RepositoryFolderDisplayColumn("Type"))
                cols.Add(New RepositoryFolderDisplayColumn("Created Year"))
                ' Assigning the memento is what rebuilds the list with these columns.
                rfc.State = New RepositoryFolderControlVisualPropertyMemento(cols)
                Dim lv As ListView = Find(Of ListView)(rfc, "FolderListView")
                Assert.AreEqual("Created Year", lv.Columns(1).Text)
                ' Column 0 carries the item's text, here its Type value.
                Assert.AreEqual("Folder", lv.Items(0).Text)
                Assert.AreEqual(item.CreationDate.Year.ToString, lv.Items(0).SubItems(1).Text)
                ' The second item is stored outside the control, so only a reload can show it.
                holder.Items.Add(t.NewFolder("Second").CreateHandle)
                holder.Persist()
                ' F5 reloads, taking the list from one item to two.
                PressKey(lv, Keys.F5)
                Assert.AreEqual(2, lv.Items.Count)
            End Using
        End Using
    End Sub

    ' The Quick Report writes one sheet per object of the folder.
    <Test>
    Public Sub QuickReportWritesASheetPerObject()
        Using t As New TestRepository
            Dim holder As New RepositoryFolder("Holder", t.Repository)
            holder.Items.Add(t.NewFolder("First item").CreateHandle)
            holder.Items.Add(t.NewFolder("Second item").CreateHandle)
            holder.Persist()
            Dim fn As String = Path.Combine(t.Folder, "report.xls")
            Dim rpt As New RepositoryFolderReport(holder)
            rpt.CreateXLSReport(fn)
            ' The raw file bytes are decoded as text only so that StringAssert can search them;
            ' each sheet is found by its "<description> created" text.
            Dim text As String = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(fn))
            StringAssert.Contains("First item created", text)
            StringAssert.Contains("Second item created", text)
        End Using
    End Sub

    ' The search window finds objects by the text typed.
    <Test>
    Public Sub SearchWindowFindsObjects()
        Using t As New TestRepository
            t.NewFolder("Alpha")
            t.NewFolder("Beta")
            Dim pane As New RepositorySearchPane(t.Repository)
            Using f As New UserControlHostForm("Search", pane)
                f.Show()
                Application.DoEvents()
                ' The query combines a Key op Value condition with a free word; both must hold, so
                ' Beta is left out.
                Find(Of RichTextBox)(pane, "SearchStringRichTextBox").Text = "Type = Folder alpha"
                Find(Of Button)(pane, "SearchButton").PerformClick()
                Dim found As RepositoryObjectHandleCollection = Find(Of RepositoryFolderControl)(pane, "WorkbookFolderControl").Folder.Items
                Assert.AreEqual(1, found.Count)
                Assert.AreEqual("Alpha", found(0).Description)

                ' The folder dragged from the list onto the box becomes a query of its attributes.
                Dim box As RichTextBox = Find(Of RichTextBox)(pane, "SearchStringRichTextBox")
                box.Text = ""
                ' The dragged data is the result collection itself; Copy is the only allowed
                ' effect, and the current one starts as None.
                Dim drag As New DragEventArgs(New DataObject(found), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                ' OnDragEnter must accept the data, setting Effect to Copy.
                Run(box, "OnDragEnter", drag)
                Assert.AreEqual(DragDropEffects.Copy, drag.Effect)
                ' The drop writes a query into the emptied box; running it must select Alpha
                ' alone.
                Run(box, "OnDragDrop", drag)
                Find(Of Button)(pane, "SearchButton").PerformClick()
                found = Find(Of RepositoryFolderControl)(pane, "WorkbookFolderControl").Folder.Items
                Assert.AreEqual("Alpha", String.Join(",", found.Cast(Of RepositoryObjectHandle).Select(Function(h) h.Description)))
            End Using
        End Using
    End Sub

    ' The search calendar draws its days; a day picked on it, then a range as a drag
    ' picks, becomes the Modified condition and lists what was modified then.
    <Test>
    Public Sub SearchCalendarFindsObjectsModifiedInTheDaysPicked()
        Using t As New TestRepository
            t.NewFolder("Alpha")
            Dim pane As New RepositorySearchPane(t.Repository)
            Using f As New UserControlHostForm("Search", pane)
                f.Show()
                Application.DoEvents()
                Dim cal As MonthCalendar = Find(Of MonthCalendar)(pane, "SearchMonthCalendar")
                ' Counts the dark pixels that fall inside the day cells, as evidence that day
                ' numbers are drawn.
                Dim ink As Integer = 0
                Using b As New Drawing.Bitmap(cal.Width, cal.Height)
                    cal.DrawToBitmap(b, New Drawing.Rectangle(Drawing.Point.Empty, cal.Size))
                    For x As Integer = 0 To b.Width - 1
                        For y As Integer = 0 To b.Height - 1
                            ' A pixel counts only if it is dark (brightness under 0.3) and its
                            ' point hits a date on the calendar, so headers and borders are
                            ' ignored.
                            If b.GetPixel(x, y).GetBrightness < 0.3 AndAlso cal.HitTest(x, y).HitArea = MonthCalendar.HitArea.Date Then ink += 1
                        Next
                    Next
                End Using
                Assert.Greater(ink, 100, "day numbers drawn")

                Dim text As RichTextBox = Find(Of RichTextBox)(pane, "SearchStringRichTextBox")
                Dim found As RepositoryFolderControl = Find(Of RepositoryFolderControl)(pane, "WorkbookFolderControl")
                Dim yesterday As Date = Today.AddDays(-1)
                ' Picking one day writes a contains condition on that date, using the yyyy-MM-dd
                ' form.
                cal.SetDate(yesterday)
                Assert.AreEqual("Modified ~ """ & yesterday.ToString("yyyy-MM-dd") & """", text.Text)
                ' Alpha was stored today, so a search on yesterday finds nothing.
                Assert.AreEqual(0, found.Folder.Items.Count)
                ' A two-day range becomes a pair of conditions, from yesterday through today,
                ' which both must hold.
                cal.SelectionRange = New SelectionRange(yesterday, Today)
                Assert.AreEqual("Modified >= """ & yesterday.ToString("yyyy-MM-dd") & """ Modified <= """ & Today.ToString("yyyy-MM-dd") & """", text.Text)
                Assert.AreEqual({"Alpha"}, found.Folder.Items.Cast(Of RepositoryObjectHandle).Select(Function(h) h.Description).ToArray)
            End Using
        End Using
    End Sub

    ' Recent Analysis lists the user's objects, newest change first, without system
    ' objects or objects stored as another's child.
    <Test>
    Public Sub RecentAnalysisListsNewestFirst()
        Using t As New TestRepository
            Dim older As RepositoryFolder = t.NewFolder("Older")
            ' The pause of more than a second makes the two change times differ even if they are
            ' stored only to the second.
            Threading.Thread.Sleep(1100)
            Dim newer As RepositoryFolder = t.NewFolder("Newer")
            ' The child stored under Newer must not be listed on its own.
            t.Repository.Persist(NewChild(newer))
            ' The user visual properties object is stored so the list has a system object to leave
            ' out.
            UserVisualPropertiesRepositoryObject.DefaultUserVisualPropertiesRepositoryObject(t.Repository).Persist()
            Dim rfc As New RepositoryFolderControl(t.Repository.RecentChangesGenerator, False, True, False, True)
            Using f As Form = Host(rfc)
                ' Two items are Older and Newer; the child and the system object stored above are
                ' excluded.
                Assert.AreEqual(2, rfc.Folder.Items.Count)
                Assert.AreEqual(newer.Identifier, rfc.Folder.Items(0).Identifier)
            End Using
        End Using
    End Sub

    ' The Cache Status window shows the cache's figures, and they fall to nothing when the
    ' cache is flushed.
    <Test>
    Public Sub CacheStatusShowsAndFlushes()
        Using t As New TestRepository
            t.NewFolder("Cached")
            Using f As New RepositoryCachePropetiesForm(t.Repository)
                f.Show()
                Application.DoEvents()
                Dim grid As PropertyGrid = Find(Of PropertyGrid)(f, "CachePropertyGrid")
                Assert.AreEqual(1, CType(grid.SelectedObject, Repository.RepositoryCacheStatistics).CachedObjects)
                t.Repository.ClearCache()
                Find(Of Button)(f, "RefreshButton").PerformClick()
                Assert.AreEqual(0, CType(grid.SelectedObject, Repository.RepositoryCacheStatistics).CachedObjects)
            End Using
        End Using
    End Sub

#End Region

#Region " Rules "

    ' Objects read back from another connection as stored: items, a child with its rows, and
    ' encryption that needs the passphrase (a wrong one is refused).
    <Test>
    Public Sub PersistedObjectsReadBackFromAnotherConnection()
        Using t As New TestRepository
            Dim pass As RepositoryObjectHandle = NewPassphrase(t.Repository, "right")
            Dim parent As New RepositoryFolder("Parent", t.Repository)
            ' The link names an identifier "x" that no stored object carries; it must still read
            ' back with its description.
            parent.Items.Add(New RepositoryObjectHandle("x", "Linked"))
            parent.EncryptionSettings = New EncryptionSettings(pass, CryptoProvider.AES)
            Dim child As CompactDataSetRepositoryObject = NewChild(parent)
            ' AcceptChanges marks rows a and b as unchanged, so the next line's Delete marks row a
            ' as deleted, not just removed.
            child.DataSet.AcceptChanges()
            ' After this, the child is stored holding only row b.
            child.DataSet.Tables(0).Rows(0).Delete()
            t.Repository.Persist(New RepositoryObjectCollection(parent, child))
            ' Releasing the first connection means the reads below go through a new one that has
            ' no password set.
            t.Repository.ReleaseDataSource()

            Dim rep As Repository = StandardRepositoryFactory.OpenRepository(t.FileName)
            Try
                ' The new connection asks the provider, so a wrong answer must be refused.
                Repository.PasswordProvider = New FixedPassword("wrong")
                Assert.Throws(Of InvalidPasswordException)(Sub() rep.GetObject(parent.Identifier))
                Repository.PasswordProvider = New FixedPassword("right")
                Dim back As RepositoryFolder = CType(rep.GetObject(parent.Identifier), RepositoryFolder)
                Assert.AreEqual("Linked", back.Items(0).Description)
                Assert.AreEqual(pass.Identifier, back.EncryptionSettings.PassphraseHandle.Identifier)
                ' A freshly read object must be Unchanged, so reading alone gives nothing to
                ' persist.
                Assert.AreEqual(PersistanceStatus.Unchanged, back.ObjectState)
                Dim rows As CompactDataSetRepositoryObject = CType(rep.GetObject(child.Identifier), CompactDataSetRepositoryObject)
                Assert.AreEqual(parent.Identifier, rows.ParentIdentifier)
                ' Only row b survives, since row a was marked deleted before the store; NUnit
                ' compares the sequence element by element.
                Assert.AreEqual({"b"}, rows.DataSet.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
            Finally
                rep.ReleaseDataSource()
            End Try
        End Using
    End Sub

    ' Delete: a folder's link doesn't keep an object (it is left dead), a reference from another
    ' object does unless that object goes too, children go with their parent, and a passphrase in
    ' use is kept, its users listed without their untyped children.
    <Test>
    Public Sub DeleteKeepsWhatOtherObjectsReferTo()
        Using t As New TestRepository
            Dim rep As Repository = t.Repository
            Dim linked As RepositoryFolder = t.NewFolder("Linked")
            Dim holder As New RepositoryFolder("Holder", rep)
            holder.Items.Add(linked.CreateHandle)
            holder.Persist()
            ' Delete returns the handles it had to keep; zero means Linked went even though Holder
            ' links it.
            Assert.AreEqual(0, rep.Delete(New RepositoryObjectHandleCollection(linked.CreateHandle)).Count)
            Assert.IsNull(rep.TryGetObject(linked.Identifier))

            Dim used As RepositoryFolder = t.NewFolder("Used")
            Dim child As CompactDataSetRepositoryObject = NewChild(used)
            rep.Persist(child)
            Dim chart As New DatasetChartRepositoryObject(rep)
            chart.DataObjectHandles.Add(used.CreateHandle)
            chart.Persist()
            ' Used is kept because the chart refers to it; its handle comes back in the result.
            Dim kept As RepositoryObjectHandleCollection = rep.Delete(New RepositoryObjectHandleCollection(used.CreateHandle))
            Assert.AreEqual(used.Identifier, kept(0).Identifier)
            Dim both As New RepositoryObjectHandleCollection(used.CreateHandle)
            both.Add(chart.CreateHandle)
            ' Deleting the referrer in the same call frees Used, so nothing is kept.
            Assert.AreEqual(0, rep.Delete(both).Count)
            Assert.IsNull(rep.TryGetObject(chart.Identifier))
            ' The child stored under Used goes with its parent.
            Assert.IsNull(rep.TryGetObject(child.Identifier))

            Dim pass As RepositoryObjectHandle = NewPassphrase(rep, "pw")
            Dim secret As New RepositoryFolder("Secret", rep)
            secret.EncryptionSettings = New EncryptionSettings(pass, CryptoProvider.AES)
            rep.Persist(New RepositoryObjectCollection(secret, NewChild(secret)))
            Dim passHands As New RepositoryObjectHandleCollection(pass)
            ' The passphrase is kept because Secret is encrypted with it.
            Assert.AreEqual(1, rep.Delete(passHands).Count)
            Dim users As RepositoryFolder = rep.CreateFolderForReferingObjects(passHands)
            ' Only Secret is listed, although its child was stored along with it.
            Assert.AreEqual(1, users.Items.Count)
            Assert.AreEqual(secret.Identifier, users.Items(0).Identifier)
        End Using
    End Sub

    ' Search syntax: Key op Value (= ignoring case, ~ contains, numeric or date comparison, "_" for
    ' a space, quotes), free words, named periods and "me", all of which must hold.
    <Test>
    Public Sub SearchSyntaxSelectsMatchingObjects()
        Using t As New TestRepository
            Dim a As New RepositoryFolder("Alpha report", t.Repository)
            a.CreationDate = New DateTime(2020, 1, 15, 10, 0, 0)
            a.Persist()
            Dim b As New RepositoryFolder("Beta", t.Repository)
            b.CreationDate = New DateTime(2021, 6, 1, 10, 0, 0)
            b.Persist()
            ' Each key is a query and each value the one description it must find; the two
            ' creation dates (2020-01-15 and 2021-06-01) separate the cases.
            Dim cases As New Dictionary(Of String, String) From {
                {"Description = ""alpha REPORT""", "Alpha report"},
                {"Description ~ eta", "Beta"},
                {"Created = 2020-01-15", "Alpha report"},
                {"Created < 2021-01-01", "Alpha report"},
                {"Created >= 2021-01-01 Created <= 2021-06-01", "Beta"},
                {"Created_Year > 2020", "Beta"},
                {"Created_Month = January", "Alpha report"},
                {"""alpha rep""", "Alpha report"},
                {"beta me last hour", "Beta"},
                {"Type = Folder alpha", "Alpha report"}}
            For Each c As KeyValuePair(Of String, String) In cases
                Dim found As RepositoryObjectHandleCollection = t.Repository.CreateFolderForSearch(c.Key).Items
                ' The query is passed as the message, so a failure names the case. "Created <=
                ' 2021-06-01" still matches Beta, created 10:00 that day, so the comparison takes
                ' in that whole day.
                Assert.AreEqual(1, found.Count, c.Key)
                Assert.AreEqual(c.Value, found(0).Description, c.Key)
            Next
            ' Both folders match "today" although their CreationDate lies in 2020 and 2021, so the
            ' period is not measured on CreationDate.
            Assert.AreEqual(2, t.Repository.CreateFolderForSearch("today").Items.Count)
            ' Alpha was stored just now, so "last month" and "alpha" together match nothing.
            Assert.AreEqual(0, t.Repository.CreateFolderForSearch("last month alpha").Items.Count)
            Assert.AreEqual(0, t.Repository.CreateFolderForSearch("Owner = nobody").Items.Count)
        End Using
    End Sub

    ' Export copies rows as stored: an encrypted object, its child and the passphrase arrive and
    ' read back in the destination with the same passphrase.
    <Test>
    Public Sub ExportCarriesChildrenAndPassphrase()
        Using t As New TestRepository, dest As New TestRepository
            Dim pass As RepositoryObjectHandle = NewPassphrase(t.Repository, "pw")
            Dim secret As New RepositoryFolder("Secret", t.Repository)
            secret.EncryptionSettings = New EncryptionSettings(pass, CryptoProvider.AES)
            Dim child As CompactDataSetRepositoryObject = NewChild(secret)
            t.Repository.Persist(New RepositoryObjectCollection(secret, child))
            t.Repository.Export(New RepositoryObjectHandleCollection(secret.CreateHandle), dest.Repository)
            dest.Repository.SetPassword(pass, "pw")
            Assert.AreEqual("Secret", dest.Repository.GetObject(secret.Identifier).Description)
            Assert.AreEqual(2, CType(dest.Repository.GetObject(child.Identifier), CompactDataSetRepositoryObject).DataSet.Tables(0).Rows.Count)
            Assert.AreEqual(1, dest.Repository.GetObjectsByType("Repository Password").Items.Count)
        End Using
    End Sub

    ' The recent list holds each repository once, however its data source was made.
    <Test>
    Public Sub RecentListHoldsEachRepositoryOnce()
        ' A GUID in the file name gives a path no other run uses; the file itself is never
        ' created.
        Dim file As String = Path.Combine(Path.GetTempPath(), "recent-" & Guid.NewGuid.ToString("N") & ".dwb")
        ' The shared list is cleared first, so the count below counts only this test's entries.
        RepositoryMostRecentConnections.Connections.Clear()
        RepositoryMostRecentConnections.MakeMostMRU(New FirebirdEmbeddedDataSource(file))
        ' A second, separately made data source for the same file must be taken as the same entry.
        RepositoryMostRecentConnections.MakeMostMRU(New FirebirdEmbeddedDataSource(file))
        Assert.AreEqual(1, RepositoryMostRecentConnections.Connections.Count)
        RepositoryMostRecentConnections.Connections.Clear()
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>
    ''' Answers every password request with the same fixed string, whatever the prompt or key; SetUp
    ''' gives it Nothing.
    ''' </summary>
    Private Class FixedPassword
        Implements IPasswordProvider

        Private ReadOnly _pw As String

        Public Sub New(ByVal pw As String)
            _pw = pw
        End Sub

        ''' <summary>
        ''' Both parameters are ignored.
        ''' </summary>
        Public Function RequestPassword(ByVal prompt As String, ByVal key As String) As String Implements IPasswordProvider.RequestPassword
            Return _pw
        End Function
    End Class

    ''' <summary>A stored passphrase, its password known to the repository.</summary>
    Private Shared Function NewPassphrase(ByVal rep As Repository, ByVal pw As String) As RepositoryObjectHandle
        ' The passphrase is built in memory; it has no identifier-based handle use until it is
        ' given a repository.
        Dim p As New RepositoryPassphraseChallenge
        p.Description = "Key " & pw
        p.Repository = rep
        ' The password is registered under a handle to the passphrase before Persist is called.
        rep.SetPassword(New RepositoryObjectHandle(p), pw)
        p.Persist()
        ' A fresh handle to the now-stored passphrase is returned for use in EncryptionSettings.
        Return New RepositoryObjectHandle(p)
    End Function

    ''' <summary>Rows stored as the parent's child, as a command keeps its result.</summary>
    Private Shared Function NewChild(ByVal parent As RepositoryObject) As CompactDataSetRepositoryObject
        ' One table "T" with one string column "V" and two rows, "a" then "b"; tests count on both
        ' the two rows and their order.
        Dim ds As New DataSet
        ds.Tables.Add("T").Columns.Add("V", GetType(String))
        ds.Tables(0).Rows.Add("a")
        ds.Tables(0).Rows.Add("b")
        ' The constructor receives the parent, which the reading test checks back as
        ' ParentIdentifier.
        Return New CompactDataSetRepositoryObject(ds, parent)
    End Function

    ''' <summary>
    ''' Puts the control in a new form filling it, shows it, and lets it process its messages so the
    ''' control is fully created. The caller owns the form and disposes it with Using.
    ''' </summary>
    Private Shared Function Host(ByVal c As Control) As Form
        Dim f As New Form
        c.Dock = DockStyle.Fill
        f.Controls.Add(c)
        f.Show()
        ' Without this, handle creation and load work queued by Show may not have run when the
        ' test touches the control.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>The named control, or with "" the first of the type.</summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        ' Searches depth-first: each child is checked before its own children, in Controls order;
        ' the parent itself is never checked.
        For Each c As Control In parent.Controls
            ' An empty name matches any control of type T, so the first one found in that order
            ' wins.
            If TypeOf c Is T AndAlso (name = "" OrElse c.Name = name) Then Return DirectCast(c, T)
            Dim inner As T = Find(Of T)(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        ' When nothing matches at any depth, Nothing comes back and the caller's next member
        ' access fails.
        Return Nothing
    End Function

    ''' <summary>
    ''' Raises the control's OnKeyDown as if the key were pressed, without needing focus or a
    ''' message loop.
    ''' </summary>
    Private Shared Sub PressKey(ByVal c As Control, ByVal key As Keys)
        Run(c, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>Calls a handler or method the control doesn't make public.</summary>
    Private Shared Sub Run(ByVal target As Object, ByVal method As String, ByVal ParamArray args() As Object)
        ' Starts at the runtime type and walks up the base types until one declares the method.
        Dim t As Type = target.GetType()
        Dim m As MethodInfo = Nothing
        While m Is Nothing
            ' DeclaredOnly limits each step to one type's own members, so the most derived
            ' declaration is found first. If no type in the chain has the name, t ends as Nothing
            ' and this call throws NullReferenceException.
            m = t.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            ' Moves to the base type only when no method was found at the current one.
            t = t.BaseType
        End While
        ' The arguments must match the method's parameters in count and type, or Invoke throws.
        m.Invoke(target, args)
    End Sub

#End Region

End Class
