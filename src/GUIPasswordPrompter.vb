Option Strict On
Option Explicit On

''' <summary>
''' The interactive IPasswordProvider: a small modal dialog with a masked text box, OK and Cancel.
''' MainForm.setupPasswordPrompts gives one instance to both DataSource and Repository.
''' </summary>
''' <remarks>
''' Commands execute and persist on worker threads, and a password may be needed there (a data
''' source connecting, the repository encrypting with a passphrase not yet cached). A dialog must
''' be shown on the UI thread, so such calls are marshalled to ApplicationInfo.MainMDIWindow with
''' a blocking Invoke; the worker waits for the answer. Callers hold no UI-thread lock while asking,
''' they re-enable their controls with Invoke only after the work is done.
''' </remarks>
Public Class GUIPasswordPrompter
    Implements IPasswordProvider

    ''' <summary>
    ''' Asks the user for a password. prompt says what the password is for (DataSource passes the
    ''' source's ToString, the repository's PasswordCache the key's ToString) and is shown in the
    ''' dialog; key, when given, is the dialog's title. An empty answer confirmed with OK is
    ''' returned as "" (an empty password is legal for some sources).
    ''' </summary>
    ''' <exception cref="PasswordChallengeCancelledException">The user cancelled or closed the dialog.</exception>
    Public Function RequestPassword(ByVal prompt As String, ByVal key As String) As String Implements IPasswordProvider.RequestPassword
        Dim answer As String
        Dim ui As Form = ApplicationInfo.MainMDIWindow
        If ui IsNot Nothing AndAlso Not ui.IsDisposed AndAlso ui.IsHandleCreated AndAlso ui.InvokeRequired Then
            answer = CStr(ui.Invoke(New Func(Of String, String, String)(AddressOf Ask), prompt, key))
        Else
            answer = Ask(prompt, key)
        End If
        If answer Is Nothing Then
            Throw New PasswordChallengeCancelledException("The password request for " & prompt & " was cancelled")
        End If
        Return answer
    End Function

    ''' <summary>
    ''' Shows the dialog on the calling thread. Returns Nothing when cancelled.
    ''' </summary>
    Private Shared Function Ask(ByVal prompt As String, ByVal key As String) As String
        Using f As New PasswordPromptForm(prompt, key)
            If f.ShowDialog() = DialogResult.OK Then
                Return f.Password
            End If
            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' The dialog itself, built in code (it needs no images or resources).
    ''' </summary>
    Private Class PasswordPromptForm
        Inherits Form

        Private ReadOnly _promptLabel As New Label
        Private ReadOnly _passwordTextBox As New TextBox
        Private ReadOnly _okButton As New Button
        Private ReadOnly _cancelButton As New Button

        Public Sub New(ByVal prompt As String, ByVal key As String)
            SuspendLayout()

            _promptLabel.Location = New Point(12, 12)
            _promptLabel.Size = New Size(376, 44)
            _promptLabel.Text = "Enter the password for " & If(String.IsNullOrEmpty(prompt), "this object", prompt)
            _promptLabel.Name = "PromptLabel"

            _passwordTextBox.Location = New Point(12, 60)
            _passwordTextBox.Size = New Size(376, 20)
            _passwordTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            _passwordTextBox.PasswordChar = "*"c
            _passwordTextBox.Name = "PasswordTextBox"
            _passwordTextBox.TabIndex = 0

            _okButton.Text = "OK"
            _okButton.Location = New Point(232, 92)
            _okButton.Size = New Size(75, 23)
            _okButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            _okButton.DialogResult = DialogResult.OK
            _okButton.Name = "FormOKButton"
            _okButton.TabIndex = 1

            _cancelButton.Text = "Cancel"
            _cancelButton.Location = New Point(313, 92)
            _cancelButton.Size = New Size(75, 23)
            _cancelButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            _cancelButton.DialogResult = DialogResult.Cancel
            _cancelButton.Name = "FormCancelButton"
            _cancelButton.TabIndex = 2

            ClientSize = New Size(400, 127)
            Controls.AddRange(New Control() {_promptLabel, _passwordTextBox, _okButton, _cancelButton})
            AcceptButton = _okButton
            CancelButton = _cancelButton
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            Text = If(String.IsNullOrEmpty(key), "Enter password", key)
            Name = "PasswordPromptForm"

            ResumeLayout(False)
        End Sub

        Public ReadOnly Property Password() As String
            Get
                Return _passwordTextBox.Text
            End Get
        End Property

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Activate()
            _passwordTextBox.Focus()
        End Sub
    End Class

End Class
