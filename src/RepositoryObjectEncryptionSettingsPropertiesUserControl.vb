Option Strict On
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Chooses encryption settings: a passphrase (a RepositoryPassphraseChallenge of the repository)
''' or "no encryption", and a cypher. Hosted by BulkEncryptionForm (target of a migration) and by
''' MainForm's "Set default encryption" OK/Cancel host. "Add a passphrase..." opens
''' CreatePasswordForm; "Verify..." proves the user knows the selected passphrase.
''' </summary>
''' <remarks>
''' Inside an IUserControlHostOKCancel host, OK is refused until the selected passphrase has been
''' verified, so a default cannot be set to a passphrase the user does not know.
''' </remarks>
Public Class RepositoryObjectEncryptionSettingsPropertiesUserControl

    ''' <summary>The text of the list item that stands for no encryption (its Tag is Nothing).</summary>
    Public Const NoEncryptionText As String = "(No encryption)"

    Private _rep As Repository
    Private _es As EncryptionSettings
    ''' <summary>False for the designer constructor: PopulateForm then starts from the repository's default.</summary>
    Private _esGiven As Boolean
    Private _host As IUserControlHostOKCancel

    ''' <summary>
    ''' For the designer (BulkEncryptionForm); call PopulateForm before use.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        For Each cp As CryptoProvider In [Enum].GetValues(GetType(CryptoProvider))
            CypherComboBox.Items.Add(cp)
        Next
        CypherComboBox.SelectedItem = CryptoProvider.AES
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Starts from es (for example the repository's current default) and lists rep's passphrases.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal es As EncryptionSettings)
        Me.New()
        _es = es
        _esGiven = True
        PopulateForm(rep)
    End Sub

    ''' <summary>
    ''' The chosen settings: empty (IsEmpty) for "no encryption" or no selection, otherwise the
    ''' selected passphrase's handle with the selected cypher.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property EncryptionSettings() As EncryptionSettings
        Get
            Dim h As RepositoryObjectHandle = SelectedPassphrase()
            If h Is Nothing Then Return New EncryptionSettings()
            Return New EncryptionSettings(h, SelectedCypher())
        End Get
    End Property

    ''' <summary>
    ''' Lists rep's passphrases and selects the starting settings: those given to the constructor,
    ''' or, with the designer constructor, rep.DefaultEncryptionSettings. Failures reading the
    ''' repository are logged and leave only "no encryption" in the list.
    ''' </summary>
    Public Sub PopulateForm(ByVal rep As Repository)
        _rep = rep
        If Not _esGiven AndAlso rep IsNot Nothing Then
            Try
                _es = rep.DefaultEncryptionSettings
            Catch ex As Exception
                TraceLog.Log(ex)
            End Try
        End If
        Try
            populatePassphraseList(rep, PassphraseListView)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
        SelectSettings(_es)
    End Sub

    ''' <summary>
    ''' Fills lv with "no encryption" (Tag Nothing) followed by every RepositoryPassphraseChallenge
    ''' of rep sorted by description (Tag = its RepositoryObjectHandle, subitem = owner). Adds the
    ''' Passphrase and Owner columns when lv has none. Reads only handles and search attributes, so
    ''' no passphrase is asked for.
    ''' </summary>
    Public Shared Sub populatePassphraseList(ByVal rep As Repository, ByVal lv As ListView)
        lv.BeginUpdate()
        Try
            lv.Items.Clear()
            If lv.Columns.Count = 0 Then
                lv.Columns.Add("Passphrase", 300, HorizontalAlignment.Left)
                lv.Columns.Add("Owner", 150, HorizontalAlignment.Left)
            End If
            Dim none As New ListViewItem(NoEncryptionText)
            none.Tag = Nothing
            lv.Items.Add(none)
            If rep Is Nothing Then Return

            Dim passphraseType As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(RepositoryPassphraseChallenge))
            Dim hands As RepositoryObjectHandleCollection = rep.GetObjectsByType(passphraseType).Items
            Dim attributes As Repository.RepositoryObjectAttributesSet = Nothing
            Try
                attributes = rep.GetDataObjectAttributesSet(hands)
            Catch ex As Exception
                TraceLog.Log(ex) 'owners are only decoration
            End Try
            Dim ownerKey As String = SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Owner)

            Dim items As New List(Of ListViewItem)
            For Each h As RepositoryObjectHandle In hands
                Dim owner As String = ""
                If attributes IsNot Nothing Then
                    Try
                        owner = attributes.KeyValue(h.Identifier, ownerKey)
                    Catch ex As Exception
                        owner = ""
                    End Try
                End If
                Dim lvi As New ListViewItem(New String() {h.Description, owner})
                lvi.Tag = h
                items.Add(lvi)
            Next
            items.Sort(Function(a, b) String.Compare(a.Text, b.Text, StringComparison.CurrentCultureIgnoreCase))
            lv.Items.AddRange(items.ToArray())
        Finally
            lv.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Proves the user knows the passphrase of item (an item of populatePassphraseList): reads the
    ''' RepositoryPassphraseChallenge back through rep, which asks for its password unless cached
    ''' and decrypts the challenge with it. Returns the passphrase's handle, or Nothing for the "no
    ''' encryption" item (callers read Nothing as "unencrypted").
    ''' </summary>
    ''' <exception cref="InvalidPasswordException">Wrong passphrase; the user has been told.</exception>
    ''' <exception cref="PasswordChallengeCancelledException">The prompt was cancelled; the user has been told.</exception>
    ''' <remarks>
    ''' A failure throws rather than returning Nothing, because Nothing would open the unencrypted
    ''' objects in RepositoryObjectPasswordSearchForm; that form catches the exception and stays
    ''' open.
    ''' </remarks>
    Public Shared Function VerifySelectedPassphrase(ByVal rep As Repository, ByVal item As ListViewItem) As RepositoryObjectHandle
        If item Is Nothing Then Throw New ArgumentNullException("item")
        Dim h As RepositoryObjectHandle = TryCast(item.Tag, RepositoryObjectHandle)
        If h Is Nothing Then Return Nothing
        Try
            Dim ro As RepositoryObject = rep.GetObject(h)
            If Not TypeOf ro Is RepositoryPassphraseChallenge Then
                Throw New ArgumentException(h.Description & " is not a passphrase")
            End If
            Return h
        Catch ex As InvalidPasswordException
            MessageBoxes.CouldNotDecryptObject()
            Throw
        Catch ex As PasswordChallengeCancelledException
            MessageBoxes.PassphraseCanceled()
            Throw
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBoxes.CantOpenObject()
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Selection

    ''' <summary>
    ''' Reads ListViewItem.Selected rather than SelectedItems: under Mono SelectedItems stays empty
    ''' until the list's handle exists, and the settings may be read before the control is shown.
    ''' </summary>
    Private Function SelectedItem() As ListViewItem
        For Each lvi As ListViewItem In PassphraseListView.Items
            If lvi.Selected Then Return lvi
        Next
        Return Nothing
    End Function

    Private Function SelectedPassphrase() As RepositoryObjectHandle
        Dim lvi As ListViewItem = SelectedItem()
        If lvi Is Nothing Then Return Nothing
        Return TryCast(lvi.Tag, RepositoryObjectHandle)
    End Function

    Private Function SelectedCypher() As CryptoProvider
        If CypherComboBox.SelectedItem Is Nothing Then Return CryptoProvider.AES
        Return DirectCast(CypherComboBox.SelectedItem, CryptoProvider)
    End Function

    ''' <summary>
    ''' Selects es's passphrase (adding an item for it if the repository no longer lists it, so an
    ''' unchanged OK keeps it) or "no encryption", and es's cypher.
    ''' </summary>
    Private Sub SelectSettings(ByVal es As EncryptionSettings)
        Dim target As ListViewItem = Nothing
        For Each lvi As ListViewItem In PassphraseListView.Items
            Dim h As RepositoryObjectHandle = TryCast(lvi.Tag, RepositoryObjectHandle)
            If (es.IsEmpty AndAlso h Is Nothing) OrElse (Not es.IsEmpty AndAlso h IsNot Nothing AndAlso h.Equals(es.PassphraseHandle)) Then
                target = lvi
                Exit For
            End If
        Next
        If target Is Nothing AndAlso Not es.IsEmpty Then
            target = New ListViewItem(New String() {es.PassphraseHandle.Description, ""})
            target.Tag = es.PassphraseHandle
            PassphraseListView.Items.Add(target)
        End If
        If target IsNot Nothing Then
            target.Selected = True
            target.Focused = True
            target.EnsureVisible()
        End If
        CypherComboBox.SelectedItem = If(es.IsEmpty, CryptoProvider.AES, es.Cypher)
        UpdateControls()
    End Sub

    Private Sub UpdateControls()
        Dim encrypted As Boolean = SelectedPassphrase() IsNot Nothing
        CypherComboBox.Enabled = encrypted
        VerifyButton.Enabled = encrypted AndAlso _rep IsNot Nothing
        AddPassphraseButton.Enabled = _rep IsNot Nothing
    End Sub

    Private Sub PassphraseListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PassphraseListView.SelectedIndexChanged
        UpdateControls()
    End Sub

    '------------------------------------------------------------------------------
    ' Buttons

    Private Sub AddPassphraseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddPassphraseButton.Click
        Try
            Using f As New CreatePasswordForm(_rep)
                If f.ShowDialog(FindForm()) = DialogResult.OK AndAlso f.PasswordObject IsNot Nothing Then
                    Dim cypher As CryptoProvider = SelectedCypher()
                    populatePassphraseList(_rep, PassphraseListView)
                    SelectSettings(New EncryptionSettings(New RepositoryObjectHandle(f.PasswordObject), cypher))
                End If
            End Using
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub VerifyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerifyButton.Click
        Try
            If VerifySelectedPassphrase(_rep, SelectedItem()) IsNot Nothing Then
                MessageBoxes.CouldDecryptObject()
            End If
        Catch ex As Exception
            'the user has been told by VerifySelectedPassphrase
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' OK/Cancel host: refuse OK for a passphrase the user cannot prove

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        Dim host As IUserControlHostOKCancel = TryCast(FindForm(), IUserControlHostOKCancel)
        If host Is _host Then Return
        If _host IsNot Nothing Then RemoveHandler _host.HostOKButtonClickClose, AddressOf Host_OKButtonClickClose
        _host = host
        If _host IsNot Nothing Then AddHandler _host.HostOKButtonClickClose, AddressOf Host_OKButtonClickClose
    End Sub

    Private Sub Host_OKButtonClickClose(ByVal sender As Object, ByVal args As CancelEventArgs)
        Dim lvi As ListViewItem = SelectedItem()
        If lvi Is Nothing OrElse lvi.Tag Is Nothing Then Return
        Try
            VerifySelectedPassphrase(_rep, lvi)
        Catch ex As Exception
            args.Cancel = True
        End Try
    End Sub

End Class
