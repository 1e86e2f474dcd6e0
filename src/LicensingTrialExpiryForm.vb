''' <summary>
''' Shows the trial-expiry notice and gives a seven-day grace period after the expiry date passed to
''' the constructor. Within the grace period the button returns OK. After it, the button reads
''' "Close" and returns Cancel. Links in either control open through Process.Start.
''' </summary>
Public Class LicensingTrialExpiryForm

    Private _expiry As DateTime

    Public Sub New(ByVal expiry As DateTime)
        Me.InitializeComponent()
        _expiry = expiry
    End Sub

    Private Sub LicensingTrialExpiryForm_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The label is set only once, at load, but Grace is checked again on click. If grace runs
        ' out while the dialog is open, the button still reads OK yet returns Cancel.
        If Not Me.Grace Then
            Me.FormOKButton.Text = "Close"
        End If
    End Sub

    Private Sub FormOKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormOKButton.Click
        If Me.Grace Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Private Function Grace() As Boolean
        ' This compares against local Now. An expiry three days ago gives True; eight days ago
        ' gives False.
        Return _expiry.AddDays(7) > Now()
    End Function

    Private Sub URLLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles URLLinkLabel.LinkClicked
        ' Any error from starting the browser is ignored for this label. The rich text box handler
        ' does not catch it.
        Try
            launchBrowser(URLLinkLabel.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RichTextBox1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        Me.launchBrowser(e.LinkText)
    End Sub

    Private Sub launchBrowser(ByVal ulr As String)
        Process.Start(ulr)
    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RichTextBox1.TextChanged
    End Sub
End Class
