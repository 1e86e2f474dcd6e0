''' <summary>
''' Dialog that lists the passphrases in a repository and opens one folder window for each
''' passphrase the user picks. Load fills the list and preselects any handles given to the
''' constructor. The button or a double-click opens the windows and then closes the dialog. The
''' shared ShowSourceObjects builds a PassphraseClientsFolderGenerator, hosts it in a new MDI child
''' window and returns that window.
''' </summary>
Public Class RepositoryObjectPasswordSearchForm

    Private _rep As Repository
    ''' <summary>
    ''' Starts empty, so when the one-argument constructor is used, Load preselects nothing.
    ''' </summary>
    Private _initHands As New RepositoryObjectHandleCollection

    Public Sub New(ByVal rep As Repository)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _rep = rep
    End Sub

    Public Sub New(ByVal rep As Repository, ByVal initHands As RepositoryObjectHandleCollection)
        ' Runs the designer setup and stores the repository before the initial selection is
        ' replaced.
        Me.New(rep)
        _initHands = initHands
    End Sub

    Private Sub RepositoryObjectPasswordSearchForm_Load( _
      ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            RepositoryObjectEncryptionSettingsPropertiesUserControl.populatePassphraseList(_rep, SourcePassphraseListView)

            'select any
            For Each Item As ListViewItem In Me.SourcePassphraseListView.Items
                ' Each list item's Tag is expected to hold the passphrase handle placed there by
                ' populatePassphraseList.
                Dim rho As RepositoryObjectHandle = Item.Tag
                ' Matching uses the collection's IndexOf, so an item is selected only if its
                ' handle is found in the initial collection.
                If _initHands.IndexOf(rho) >= 0 Then
                    Item.Selected = True
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowSourceObjectsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowSourceObjectsButton.Click
        ShowSourceObjects()
    End Sub

    Private Sub SourcePassphraseListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourcePassphraseListView.DoubleClick
        ShowSourceObjects()
    End Sub

    Private Sub ShowSourceObjects()
        Try
            ' Each selected passphrase opens its own window, so selecting three items opens three
            ' windows.
            For Each PassphraseListItem As ListViewItem In Me.SourcePassphraseListView.SelectedItems
                Dim sourcePass As RepositoryObjectHandle = _
                    RepositoryObjectEncryptionSettingsPropertiesUserControl.VerifySelectedPassphrase(_rep, PassphraseListItem)
                ShowSourceObjects(sourcePass, _rep, MdiParent)
            Next
            ' Reached only if every window opened without an exception; otherwise the dialog stays
            ' open.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Function ShowSourceObjects(ByVal sourcePass As RepositoryObjectHandle, ByVal rep As Repository, ByVal mdiParent As Form) As Form
        Dim lReturn As Form = Nothing
        Try
            Dim titleDesc As String

            ' Nothing stands for unencrypted objects and gives its own title, for example
            ' "Unencrypted Source Objects".
            If sourcePass Is Nothing Then
                titleDesc = "Unencrypted Source Objects"
            Else
                titleDesc = "Source Objects encrypted by " & sourcePass.Description
            End If

            lReturn = showAffectedObjects(titleDesc, New PassphraseClientsFolderGenerator(rep, sourcePass), mdiParent)
        Catch ex As Exception
            ' On any failure the caller gets Nothing instead of an exception.
            lReturn = Nothing
        End Try
        Return lReturn
    End Function

    Private Shared Function showAffectedObjects(ByVal title As String, ByVal doc As IRepositoryFolderGenerator, ByVal mdiParent As Form) As Form
        Dim lNewWindow As Form = Nothing
        Try
            Dim targetRepControl As New RepositoryFolderControl(doc, False, True, False, False)
            Dim udf As New UserControlHostForm(title, targetRepControl)
            ' The parent is set before Show so that the window opens as a child of the given MDI
            ' parent.
            udf.MdiParent = mdiParent
            udf.Show()
            lNewWindow = udf
        Catch ex As Exception
            lNewWindow = Nothing
        End Try
        Return lNewWindow
    End Function

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
