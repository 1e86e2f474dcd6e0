Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Passphrases, encrypted objects, the default encryption and cached passwords.
''' </summary>
<TestFixture>
Public Class EncryptionTests

#Region " Helpers "

    ''' <summary>As before the program starts: no main window, and a password provider given no
    ''' answers, so an unexpected request fails the test instead of waiting.</summary>
    <SetUp>
    Public Sub NoMainWindow()
        ApplicationInfo.MainMDIWindow = Nothing
        Repository.PasswordProvider = New ListedPasswords()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal c As Control, ByVal name As String) As T
        Return CType(c.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function FindAll(Of T As Control)(ByVal c As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each child As Control In c.Controls
            If TypeOf child Is T Then l.Add(CType(child, T))
            l.AddRange(FindAll(Of T)(child))
        Next
        Return l
    End Function

    ''' <summary>The descriptions a folder window lists.</summary>
    Private Shared Function Listed(ByVal host As Form) As String()
        Dim rfc As RepositoryFolderControl = FindAll(Of RepositoryFolderControl)(host)(0)
        Return rfc.Folder.Items.Cast(Of RepositoryObjectHandle).Select(Function(h) h.Description).OrderBy(Function(s) s).ToArray
    End Function

    ''' <summary>
    ''' Answers, in order, the windows the program opens while it runs (password prompts, message
    ''' boxes, dialogs), from a timer, as a user would. Messages keeps the text of each message box.
    ''' </summary>
    Private Class Answerer
        Implements IDisposable

        Private ReadOnly _answers As New Queue(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form), Boolean))
        Private ReadOnly _seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Private WithEvents _tm As New Timer With {.Interval = 150}
        Public ReadOnly Messages As New List(Of String)

        Public Sub New()
            _tm.Start()
        End Sub

        Public ReadOnly Property Remaining() As Integer
            Get
                Return _answers.Count
            End Get
        End Property

        ''' <summary>again: the window may be one answered before.</summary>
        Private Sub Add(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form), Optional ByVal again As Boolean = False)
            _answers.Enqueue(Tuple.Create(match, act, again))
        End Sub

        ''' <summary>The password prompt: types the answer and OK, or Cancel for Nothing.</summary>
        Public Function Passphrase(ByVal answer As String) As Answerer
            Add(Function(f) f.Name = "PasswordPromptForm",
                Sub(f)
                    If answer Is Nothing Then
                        Find(Of Button)(f, "FormCancelButton").PerformClick()
                    Else
                        Find(Of TextBox)(f, "PasswordTextBox").Text = answer
                        Find(Of Button)(f, "FormOKButton").PerformClick()
                    End If
                End Sub)
            Return Me
        End Function

        ''' <summary>A message box: keeps its text and presses the button.</summary>
        Public Function Message(Optional ByVal button As String = "OK") As Answerer
            Add(Function(f) f.GetType.Name = "MessageBoxForm",
                Sub(f)
                    Messages.Add(CStr(Member(f, "msgbox_text")))
                    FindAll(Of Button)(f).First(Function(b) b.Text = button).PerformClick()
                End Sub)
            Return Me
        End Function

        ''' <summary>"Create New Passphrase": fills it in and presses OK.</summary>
        Public Function NewPassphrase(ByVal description As String, ByVal password As String) As Answerer
            Add(Function(f) TypeOf f Is CreatePasswordForm, Sub(f) FillPassphrase(CType(f, CreatePasswordForm), description, password))
            Return Me
        End Function

        ''' <summary>"Set default encryption": picks the passphrase and cypher and presses OK.</summary>
        Public Function ChooseDefault(ByVal passphrase As String, ByVal cypher As CryptoProvider) As Answerer
            Add(Function(f) f.Text = "Set default encryption",
                Sub(f)
                    Choose(f, passphrase, cypher)
                    Find(Of Button)(f, "FormOKButton").PerformClick()
                End Sub)
            Return Me
        End Function

        ''' <summary>A window with this title, answered before or not: runs the action on it.</summary>
        Public Function Window(ByVal title As String, ByVal act As Action(Of Form)) As Answerer
            Add(Function(f) f.Text = title, act, True)
            Return Me
        End Function

        Private Sub _tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _tm.Tick
            If _answers.Count = 0 Then Return
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                Dim answer As Tuple(Of Func(Of Form, Boolean), Action(Of Form), Boolean) = _answers.Peek
                If (_seen.Contains(f) AndAlso Not answer.Item3) OrElse Not f.Visible OrElse Not answer.Item1.Invoke(f) Then Continue For
                _seen.Add(f)
                _answers.Dequeue()
                ' Run outside Tick: the answer may open the next window and wait for it, and the
                ' timer does not tick again while its Tick handler runs.
                f.BeginInvoke(answer.Item2, f)
                Return
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _tm.Dispose()
        End Sub
    End Class

    Private Shared Sub FillPassphrase(ByVal f As CreatePasswordForm, ByVal description As String, ByVal password As String)
        Find(Of TextBox)(f, "DescriptionTextBox").Text = description
        Find(Of TextBox)(f, "PasswordTextBox").Text = password
        Find(Of TextBox)(f, "ConfirmPasswordTextBox").Text = password
        Find(Of Button)(f, "FormOKButton").PerformClick()
    End Sub

    ''' <summary>Selects the passphrase and cypher in an encryption settings control on the form.</summary>
    Private Shared Sub Choose(ByVal f As Control, ByVal passphrase As String, ByVal cypher As CryptoProvider)
        For Each lvi As ListViewItem In Find(Of ListView)(f, "PassphraseListView").Items
            lvi.Selected = (lvi.Text = passphrase)
        Next
        Find(Of ComboBox)(f, "CypherComboBox").SelectedItem = cypher
    End Sub

    ''' <summary>A passphrase made with "Create New Passphrase", as Encryption > New Passphrase does.</summary>
    Private Shared Function CreatePassphrase(ByVal rep As Repository, ByVal description As String, ByVal password As String, ByVal makeDefault As Boolean) As RepositoryPassphraseChallenge
        Using f As New CreatePasswordForm(rep, makeDefault)
            f.Show()
            FillPassphrase(f, description, password)
            Return f.PasswordObject
        End Using
    End Function

    ''' <summary>Answers password requests from a list; Nothing stands for a cancelled prompt.</summary>
    Private Class ListedPasswords
        Implements IPasswordProvider

        Private ReadOnly _answers As Queue(Of String)
        Public Asked As Integer

        Public Sub New(ByVal ParamArray answers As String())
            _answers = New Queue(Of String)(answers)
        End Sub

        Public Function RequestPassword(ByVal prompt As String, ByVal key As String) As String Implements IPasswordProvider.RequestPassword
            Asked += 1
            Dim answer As String = _answers.Dequeue()
            If answer Is Nothing Then Throw New PasswordChallengeCancelledException()
            Return answer
        End Function
    End Class

    ''' <summary>The repository as a new connection to the same file opens it: no password known.</summary>
    Private Shared Function Reopened(ByVal t As TestRepository) As Repository
        Dim rep As Repository = StandardRepositoryFactory.OpenRepository(t.FileName)
        rep.VerifyStructure()
        Return rep
    End Function

    ''' <summary>A folder stored encrypted with the passphrase, with a result stored as its child.</summary>
    Private Shared Function EncryptedFolderWithChild(ByVal t As TestRepository, ByVal pass As RepositoryPassphraseChallenge, ByVal cypher As CryptoProvider, Optional ByRef child As RepositoryObjectHandle = Nothing) As RepositoryFolder
        t.Repository.DefaultEncryptionSettings = New EncryptionSettings(New RepositoryObjectHandle(pass), cypher)
        Dim f As RepositoryFolder = t.NewFolder("Secret folder")
        Dim ds As New DataSet
        ds.Tables.Add(New DataTable("T"))
        ds.Tables(0).Columns.Add("NAME")
        ds.Tables(0).Rows.Add("Ann")
        Dim result As New CompactDataSetRepositoryObject(ds, f)
        result.Repository = t.Repository
        result.Persist()
        child = New RepositoryObjectHandle(result)
        t.Repository.DefaultEncryptionSettings = Nothing
        Return f
    End Function

#End Region

    ' Encryption > New Passphrase stores the passphrase; "Use as default" makes it the
    ' default the status bar shows.
    <Test>
    Public Sub NewPassphraseIsStoredAndBecomesDefault()
        Using t As TestRepository = NewRepository()
            Dim main As MainForm = StartProgram(t.FileName)
            CType(Member(main, "EncAddNewMenuItem"), MenuItem).PerformClick()
            Dim f As CreatePasswordForm = main.MdiChildren.OfType(Of CreatePasswordForm).Single
            Find(Of CheckBox)(f, "UseAsDefaultCheckBox").Checked = True
            FillPassphrase(f, "Team key", "team pw")
            Dim rep As Repository = Repository.DefaultRepository
            Assert.AreEqual({"Team key"}, rep.GetObjectsByType("Repository Password").Items.Cast(Of RepositoryObjectHandle).Select(Function(h) h.Description).ToArray)
            Assert.AreEqual("Team key", rep.DefaultEncryptionSettings.PassphraseHandle.Description)
            Assert.AreEqual("Using ""Team key"" key with AES encryption", CType(Member(main, "StatusBar"), Control).Text)
            main.Close()
        End Using
    End Sub

    ' OK is possible only with a description and two equal passphrases.
    <Test>
    Public Sub CreatePassphraseNeedsMatchingConfirmation()
        Using t As New TestRepository, f As New CreatePasswordForm(t.Repository)
            f.Show()
            Dim ok As Button = Find(Of Button)(f, "FormOKButton")
            Find(Of TextBox)(f, "DescriptionTextBox").Text = "Key"
            Find(Of TextBox)(f, "PasswordTextBox").Text = "one"
            Find(Of TextBox)(f, "ConfirmPasswordTextBox").Text = "two"
            Assert.IsFalse(ok.Enabled)
            Find(Of TextBox)(f, "ConfirmPasswordTextBox").Text = "one"
            Assert.IsTrue(ok.Enabled)
            Find(Of TextBox)(f, "DescriptionTextBox").Text = ""
            Assert.IsFalse(ok.Enabled)
        End Using
    End Sub

    ' A stored passphrase can't be changed.
    <Test>
    Public Sub StoredPassphraseCannotBeChanged()
        Using t As New TestRepository
            Dim p As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Key", "pw", False)
            p.PasswordHint = "changed"
            Assert.Throws(Of ArgumentException)(Sub() p.Persist())
        End Using
    End Sub

    ' The first start on a repository asks for a default passphrase and encrypts the new
    ' favorites with it.
    <Test>
    Public Sub FirstFavoritesAreEncryptedWithNewDefault()
        Using t As New TestRepository, a As Answerer = New Answerer().NewPassphrase("Fav key", "fav pw")
            Dim main As MainForm = StartProgram(t.FileName)
            Assert.AreEqual(0, a.Remaining)
            Dim es As EncryptionSettings = t.Repository.GetEncryptionSettings(New RepositoryObjectHandle(UserFavoritesFolder.UserFavoritesRepositoryId, Nothing))
            Assert.AreEqual("Fav key", es.PassphraseHandle.Description)
            main.Close()
        End Using
    End Sub

    ' Encryption > Show Passphrases lists every passphrase.
    <Test>
    Public Sub ShowPassphrasesListsEveryPassphrase()
        Using t As TestRepository = NewRepository()
            CreatePassphrase(t.Repository, "Sales", "s", False)
            CreatePassphrase(t.Repository, "Audit", "a", False)
            Dim main As MainForm = StartProgram(t.FileName)
            CType(Member(main, "EncShowPasswordsMenuItem"), MenuItem).PerformClick()
            Assert.AreEqual({"Audit", "Sales"}, Listed(OpenForm("Available Passphrases")))
            main.Close()
        End Using
    End Sub

    ' Encryption > Set Default asks for the chosen passphrase, the status bar shows it,
    ' and the next start asks for it again and restores it.
    <Test>
    Public Sub DefaultEncryptionComesBackAtNextStart()
        Using t As TestRepository = NewRepository()
            CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim main As MainForm = StartProgram(t.FileName)
            Using a As Answerer = New Answerer().ChooseDefault("Sales", CryptoProvider.DES).Passphrase("s pw")
                CType(Member(main, "EncSetDefaultMenuItem"), MenuItem).PerformClick()
            End Using
            Assert.AreEqual("Using ""Sales"" key with DES encryption", CType(Member(main, "StatusBar"), Control).Text)
            main.Close()

            Using a As Answerer = New Answerer().Passphrase("s pw")
                main = StartProgram(t.FileName)
                Assert.AreEqual(0, a.Remaining)
            End Using
            Assert.AreEqual("Using ""Sales"" key with DES encryption", CType(Member(main, "StatusBar"), Control).Text)
            main.Close()
        End Using
    End Sub

    ' A wrong passphrase keeps "Set default encryption" open and the default unchanged.
    <Test>
    Public Sub WrongPassphraseKeepsDefaultDialogOpen()
        Using t As TestRepository = NewRepository()
            CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim main As MainForm = StartProgram(t.FileName)
            Dim stayedOpen As Boolean
            Using a As Answerer = New Answerer().ChooseDefault("Sales", CryptoProvider.AES).Passphrase("wrong").Message() _
                    .Window("Set default encryption", Sub(f)
                                                          stayedOpen = f.Visible AndAlso f.DialogResult = DialogResult.None
                                                          Find(Of Button)(f, "FormCancelButton").PerformClick()
                                                      End Sub)
                CType(Member(main, "EncSetDefaultMenuItem"), MenuItem).PerformClick()
                Assert.AreEqual({"Unable to decrypt the object, check passphrase and Caps Lock?"}, a.Messages)
            End Using
            Assert.IsTrue(stayedOpen)
            Assert.AreEqual("New objects will not be encrypted by default", CType(Member(main, "StatusBar"), Control).Text)
            main.Close()
        End Using
    End Sub

    ' Cancelled prompts at the start still open the windows, and the cancelled
    ' session default is cleared with a message.
    <Test>
    Public Sub CancelledPassphraseAtStartStillOpensWindows()
        Using t As New TestRepository
            Using a As Answerer = New Answerer().NewPassphrase("Fav key", "fav pw")
                StartProgram(t.FileName).Close()
            End Using
            Using a As Answerer = New Answerer().Passphrase(Nothing).Passphrase(Nothing).Message().Passphrase(Nothing)
                Dim main As MainForm = StartProgram(t.FileName)
                Pump(Function() a.Remaining = 0)
                Assert.AreEqual({"New objects will not be encrypted"}, a.Messages)
                CollectionAssert.IsSubsetOf({"Recent Analysis", "Data Sources"}, main.MdiChildren.Select(Function(c) c.Text).ToArray)
                Assert.AreEqual(t.Repository.Description, main.Text)
                Assert.AreEqual("New objects will not be encrypted by default", CType(Member(main, "StatusBar"), Control).Text)
                main.Close()
            End Using
        End Using
    End Sub

    ' Encryption > Show Usage checks the passphrase and lists the objects encrypted with
    ' it (not their children, not the passphrase).
    <Test>
    Public Sub ShowUsageListsObjectsEncryptedWithPassphrase()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            EncryptedFolderWithChild(t, pass, CryptoProvider.AES)
            t.NewFolder("Plain folder")
            Repository.PasswordProvider = New ListedPasswords("s pw")
            Dim rep As Repository = Reopened(t)
            Dim search As New RepositoryObjectPasswordSearchForm(rep)
            search.Show()
            Find(Of ListView)(search, "SourcePassphraseListView").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Sales").Selected = True
            Find(Of Button)(search, "ShowSourceObjectsButton").PerformClick()
            Dim shown As Form = OpenForm("Source Objects encrypted by Sales")
            Assert.AreEqual({"Secret folder"}, Listed(shown))
            Assert.IsTrue(search.IsDisposed)
            shown.Close()
            rep.ReleaseDataSource()
        End Using
    End Sub

    ' "(No encryption)" lists the objects stored without a passphrase.
    <Test>
    Public Sub NoEncryptionChoiceListsPlainObjects()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            EncryptedFolderWithChild(t, pass, CryptoProvider.AES)
            t.NewFolder("Plain folder")
            Dim shown As Form = RepositoryObjectPasswordSearchForm.ShowSourceObjects(Nothing, t.Repository, Nothing)
            Assert.AreEqual("Unencrypted Source Objects", shown.Text)
            Assert.AreEqual({"Plain folder"}, Listed(shown))
            shown.Close()
        End Using
    End Sub

    ' "Convert" re-encrypts the selected objects and their children with the chosen
    ' passphrase and cypher, and reports the count.
    <Test>
    Public Sub ConvertReencryptsObjectsAndChildren()
        Using t As New TestRepository
            Dim sales As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            CreatePassphrase(t.Repository, "Audit", "a pw", False)
            Dim child As RepositoryObjectHandle = Nothing
            Dim folder As RepositoryFolder = EncryptedFolderWithChild(t, sales, CryptoProvider.AES, child)
            Dim hands As New RepositoryObjectHandleCollection(New RepositoryObjectHandle(folder))
            Using f As New BulkEncryptionForm(t.Repository, hands), a As Answerer = New Answerer().Message()
                f.Show()
                Choose(f, "Audit", CryptoProvider.RC2)
                Find(Of Button)(f, "ConvertButton").PerformClick()
                Assert.AreEqual({"Conversion completed, 1 objects converted, 0 failures"}, a.Messages)
            End Using
            For Each h As RepositoryObjectHandle In {New RepositoryObjectHandle(folder), child}
                Dim es As EncryptionSettings = t.Repository.GetEncryptionSettings(h)
                Assert.AreEqual("Audit", es.PassphraseHandle.Description)
                Assert.AreEqual(CryptoProvider.RC2, es.Cypher)
            Next
            Repository.PasswordProvider = New ListedPasswords("a pw")
            Dim rep As Repository = Reopened(t)
            Assert.AreEqual("Secret folder", rep.GetObject(folder.Identifier).Description)
            rep.ReleaseDataSource()
        End Using
    End Sub

    ' Each of the four cyphers stores an object that reads back with the passphrase.
    <Test>
    Public Sub EachCypherReadsBack()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim folder As RepositoryFolder = t.NewFolder("Secret folder")
            For Each cypher As CryptoProvider In {CryptoProvider.AES, CryptoProvider.DES, CryptoProvider.TripleDES, CryptoProvider.RC2}
                t.Repository.ChangeEncryptionSettings(folder, New EncryptionSettings(New RepositoryObjectHandle(pass), cypher))
                Repository.PasswordProvider = New ListedPasswords("s pw")
                Dim rep As Repository = Reopened(t)
                Dim read As RepositoryObject = rep.GetObject(folder.Identifier)
                Assert.AreEqual("Secret folder", read.Description, cypher.ToString)
                Assert.AreEqual(cypher, read.EncryptionSettings.Cypher)
                rep.ReleaseDataSource()
            Next
        End Using
    End Sub

    ' The password prompt opens an encrypted object only with its passphrase; a wrong or
    ' cancelled answer is not kept, so the next read asks again.
    <Test>
    Public Sub EncryptedObjectOpensOnlyWithItsPassphrase()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim folder As RepositoryFolder = EncryptedFolderWithChild(t, pass, CryptoProvider.AES)
            Repository.PasswordProvider = New GUIPasswordPrompter
            Dim rep As Repository = Reopened(t)
            Using a As Answerer = New Answerer().Passphrase("wrong").Passphrase(Nothing).Passphrase("s pw")
                Assert.Throws(Of InvalidPasswordException)(Sub() rep.GetObject(folder.Identifier))
                Assert.Throws(Of PasswordChallengeCancelledException)(Sub() rep.GetObject(folder.Identifier))
                Assert.AreEqual("Secret folder", rep.GetObject(folder.Identifier).Description)
            End Using
            rep.ReleaseDataSource()
        End Using
    End Sub

    ' A passphrase is asked for once, whatever number of objects it opens.
    <Test>
    Public Sub PassphraseIsAskedOnce()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim child As RepositoryObjectHandle = Nothing
            Dim folder As RepositoryFolder = EncryptedFolderWithChild(t, pass, CryptoProvider.AES, child)
            Dim asker As New ListedPasswords("s pw")
            Repository.PasswordProvider = asker
            Dim rep As Repository = Reopened(t)
            rep.GetObject(folder.Identifier)
            rep.GetObject(child)
            rep.GetObject(pass.Identifier)
            Assert.AreEqual(1, asker.Asked)
            rep.ReleaseDataSource()
        End Using
    End Sub

    ' Data Sources > Passwords lists the sources whose password was asked for, and Delete
    ' forgets the selected one after the confirmation.
    <Test>
    Public Sub PasswordsWindowForgetsSelectedSource()
        DataSource.ClearPasswordCache()
        Dim ds As New FirebirdDataSource
        ds.Description = "People DB"
        ds.Username = "SYSDBA"
        ds.Database = "/tmp/people.fdb"
        Dim asker As New ListedPasswords("masterkey", "masterkey")
        DataSource.PasswordProvider = asker
        ds.ConnectionString("Native")
        Using f As New DataSourcePasswordCacheForm, a As Answerer = New Answerer().Message()
            f.Show()
            Dim lv As ListView = Find(Of ListView)(f, "DataSourcesListView")
            Assert.AreEqual(1, lv.Items.Count)
            StringAssert.StartsWith("People DB(", lv.Items(0).Text)
            lv.Items(0).Selected = True
            CType(Find(Of ToolStrip)(f, "ToolStrip1").Items("DeleteToolStripButton"), ToolStripButton).PerformClick()
            Assert.AreEqual({"Clear cached data source passwords?"}, a.Messages)
            Assert.AreEqual(0, lv.Items.Count)
        End Using
        ds.ConnectionString("Native")
        Assert.AreEqual(2, asker.Asked)
    End Sub

    ' The properties window tells the passphrase and cypher an object is encrypted with.
    <Test>
    Public Sub PropertiesTellEncryption()
        Using t As New TestRepository
            Dim pass As RepositoryPassphraseChallenge = CreatePassphrase(t.Repository, "Sales", "s pw", False)
            Dim folder As RepositoryFolder = EncryptedFolderWithChild(t, pass, CryptoProvider.TripleDES)
            MainFormFactoryClass.ShowKinFormPropertiesForm(t.Repository, New RepositoryObjectHandle(folder))
            Dim host As Form = OpenForm("Secret folder Properties")
            Dim props As RepositoryObjectPropertiesUserControl = FindAll(Of RepositoryObjectPropertiesUserControl)(host)(0)
            StringAssert.IsMatch("^Encrypted with Sales using TripleDES, [1-9][0-9]* Bytes$", props.StatusBar.Text)
            host.Close()
        End Using
    End Sub

End Class
