Public Class CreatePasswordForm

    Private _rep As Repository
    Private _rp As RepositoryPassphraseChallenge

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(ByVal rep As Repository)
        Me.New()
        Me._rep = rep
    End Sub
    Public Sub New(ByVal rep As Repository, ByVal makeDefault As Boolean)
        Me.New(rep)
        Me.UseAsDefaultCheckBox.Checked = makeDefault
    End Sub

    Private Sub PasswordTextBoxes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmPasswordTextBox.TextChanged, PasswordTextBox.TextChanged, DescriptionTextBox.TextChanged
        AllowSave()
    End Sub
    Private Sub AllowSave()
        'dont let OK button be hit if these strings are empty or unequal
        Me.FormOKButton.Enabled = Not (Me.DescriptionTextBox.Text = "" OrElse Me.PasswordTextBox.Text = "" OrElse Me.PasswordTextBox.Text <> Me.ConfirmPasswordTextBox.Text)
    End Sub

    Public ReadOnly Property PasswordObject() As RepositoryPassphraseChallenge
        Get
            Return Me._rp
        End Get
    End Property

    ''' <summary>
    ''' Creates and persists the passphrase. Its password is handed to the repository first, so the
    ''' challenge (encrypted with itself) is not prompted for again; "Use as default" then makes it
    ''' the repository's default encryption.
    ''' </summary>
    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Try
            Dim rp As New RepositoryPassphraseChallenge
            rp.Description = Me.DescriptionTextBox.Text
            rp.Repository = _rep
            _rep.SetPassword(New RepositoryObjectHandle(rp), Me.PasswordTextBox.Text)
            rp.Persist()
            _rp = rp
            If Me.UseAsDefaultCheckBox.Checked Then _rep.DefaultEncryptionSettings = New EncryptionSettings(New RepositoryObjectHandle(_rp))
            If ApplicationInfo.MainMDIWindow IsNot Nothing Then
                If Me.UseAsDefaultCheckBox.Checked Then ApplicationInfo.MainMDIWindow.DefaultEncryptionSettingsChanged()
                ApplicationInfo.MainMDIWindow.AllEncryptionKeyRefresh()
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox("Unable to create the passphrase: " & ex.Message, MsgBoxStyle.Critical, "Passphrase not created")
        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CreatePasswordForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'I want to stop this form  being resized
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
    End Sub
End Class
