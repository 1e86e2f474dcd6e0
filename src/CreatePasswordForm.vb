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
