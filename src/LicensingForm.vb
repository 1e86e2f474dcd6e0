Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Net
Imports System.Security.Principal
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions


''' <summary>
''' Shows a license-agreement and key-entry dialog, and activates the entered key by asking a remote
''' server. The OK button is enabled only while the agree option is checked and the key is five
''' five-character groups that differ from the sample key placed in the box on load. Clicking OK
''' runs ActivateLicense, which packs the key and a product code into a Base64 parameter with
''' buildParam, fetches the reply with GetPageAsString, and compares the reply's status element with
''' characters taken from an MD5 hash of the key. On success the form closes with DialogResult.OK
''' and leaves the key in Tag; Cancel closes with DialogResult.Cancel.
''' </summary>
Public Class LicensingForm

#Region " Private Members "

    ''' <summary>
    ''' Sample key shown on load. It matches the key pattern in allowOK, so allowOK rejects it by an
    ''' explicit inequality check instead.
    ''' </summary>
    Private exampleKey As String = "XXXXX-YYYYY-ZZZZZ-11111-22222"

#End Region

#Region " Events "

    ' Ensure that the logo remains centered regardless of form size
    Private Sub LicensingForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout

        ' Only X changes. For example, a display width of 400 and a logo width of 100 give X =
        ' (400 - 100) \ 2 = 150.
        Me.LogoPictureBox.Location = _
            New Point((Me.DisplayRectangle.Width - Me.LogoPictureBox.Width) \ 2, _
                      Me.LogoPictureBox.Location.Y)

    End Sub

    ' Read the license RTF from an embedded resource and load it into the license textbox
    Private Sub LicensingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Setting both limits to the current size stops the user from resizing the form.
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

        KeyTextBox.Text = exampleKey

        Dim license As String = "LicenseCommunityEdition.rtf"

        GetLicenseLinkLabel.Visible = True

        Try
            'Get the running assembly.
            Dim AppAssembly As Assembly = [Assembly].GetExecutingAssembly()

            'Get specific resource using namespace and filename.
            Dim LicenseFile As Stream = AppAssembly.GetManifestResourceStream(AppAssembly.GetName().Name + "." + license)

            ' If the resource is missing, the stream is Nothing and the StreamReader constructor
            ' throws. The empty Catch then leaves the text box with its designer content.
            Dim StreamReader As StreamReader = New StreamReader(LicenseFile)
            Me.LicenseRichTextBox.Rtf = StreamReader.ReadToEnd()

            StreamReader.Close()


        Catch ex As System.Exception

        End Try
    End Sub

    ' Ensure that the form is shown in its full glory
    Private Sub LicensingForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.Focus()
    End Sub

    ' Enable or disable the OK button based on whether all the required information is entered
    Private Sub AcceptButtons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgreeRadioButton.CheckedChanged, DontAgreeRadioButton.CheckedChanged

        Me.allowOK()
    End Sub

    ' Enable or disable the OK button based on whether all the required information is entered
    Private Sub KeyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeyTextBox.TextChanged

        Me.allowOK()
    End Sub

    ' Enable or disable the OK button based on whether all the required information is entered
    Private Sub allowOK()

        ' \w accepts letters, digits and underscore, so a key such as "AB_12-..." passes. The
        ' exact sample key also passes the regex, which is why the inequality test comes first.
        Me.FormOKButton.Enabled = Me.AgreeRadioButton.Checked AndAlso Me.KeyTextBox.Text <> Me.exampleKey AndAlso (System.Text.RegularExpressions.Regex.IsMatch(Me.KeyTextBox.Text, "^\w{5}-\w{5}-\w{5}-\w{5}-\w{5}$"))

    End Sub

    ' If the license information is entered correctly, activate the programme, set the result and close
    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click

        Try
            ' Network or parsing exceptions from activation end up in the empty Catch, so the form
            ' stays open with no result set.
            If Me.ActivateLicense Then

                Me.DialogResult = Windows.Forms.DialogResult.OK
                ' Tag is how the accepted key reaches the code that showed this dialog.
                Me.Tag = KeyTextBox.Text
                Me.Close()
            End If

        Catch ex As Exception
        End Try


    End Sub

    ' Set the result and close
    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click


        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    ' Does a simple read for the web page specified by the address parameter
    Public Shared Function GetPageAsString(ByVal address As String) As String


        Dim request As HttpWebRequest
        Dim response As WebResponse = Nothing
        Dim reader As StreamReader

        Dim output As String

        Try
            ' Create the web request  
            request = DirectCast(WebRequest.Create(address), HttpWebRequest)

            ' Get response  
            request.Proxy = WebRequest.GetSystemWebProxy
            request.Credentials = CredentialCache.DefaultCredentials
            request.Accept = "text/xml"
            ' Timeout is in milliseconds, so this waits 30 seconds. Exceptions are not caught
            ' here; they pass to the caller after the Finally closes the response.
            request.Timeout = 30000

            response = request.GetResponse()

            ' Get the response stream into a reader  
            reader = New StreamReader(response.GetResponseStream())

            ' Read the whole contents and return as a string 
            Dim s = reader.ReadToEnd
            reader.Close()

            output = s

        Finally

            ' Release the response object resources  
            If response IsNot Nothing Then response.Close()

        End Try

        Return output

    End Function

#End Region

#Region " Public Methods "

    Public Function ActivateLicense() As Boolean

        Try
            ' Display the wait cursor while activating
            Cursor = Cursors.WaitCursor

            ' The wait cursor is restored in the Finally, even when activation throws.
            Return Me.ActivateLicense(Me.KeyTextBox.Text, "003", [DateTime].Now.AddDays(30).ToString)
        Finally

            Cursor = Cursors.Arrow
        End Try
    End Function

    Public Function ActivateLicense(ByVal key As String, ByVal sku As String, ByVal tag As String) As Boolean

        Dim param As String

        param = buildParam(key, sku)

        ' This call sits outside the Try below, so a failed request propagates to the caller
        ' rather than returning False.
        Dim s As String = GetPageAsString("http://www.vendor.example/rest_server.php?method=license&param=" & param)

        Try
            Dim xmlDoc As New XmlDocument()

            xmlDoc.LoadXml(s)

            Dim hash As String = getMd5Hash(key & "ctl")

            ' getMd5Hash returns 32 lowercase hex characters. The expected status is the four
            ' characters at indices 7, 6, 18 and 2, in that order.
            Dim status As String = hash(7) & hash(6) & hash(18) & hash(2)

            Dim elements As XmlNodeList = xmlDoc.GetElementsByTagName("status")

            ' Only the first status element decides the result. If there are no status elements,
            ' or XML parsing fails, the function falls off its end and returns False.
            For Each element As System.Xml.XmlNode In elements
                If Not (element.InnerText Is Nothing) AndAlso element.InnerText = status Then
                    Return True
                Else
                    Dim errorMessage As New StringBuilder
                    errorMessage.Append("There was an error vaidating your license." & vbNewLine)
                    errorMessage.Append("Please contact Support on http://vendor.example/support")

                    MsgBox(errorMessage.ToString, , "Error validating license.")
                    Return False
                End If
            Next

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds a 280-character Base64 string. "Just" plus Base64 of 128 random bytes gives 4 + 172 =
    ''' 176 characters.
    ''' </summary>
    Private Function buildParam(ByVal key As String, ByVal sku As String) As String

        Dim encoder As New UTF8Encoding
        Dim randomBytes(127) As Byte
        Dim totalData As StringBuilder
        Dim unencoded() As Byte
        Dim encoded As String


        Dim rng As RandomNumberGenerator
        rng = RandomNumberGenerator.Create
        rng.GetBytes(randomBytes)

        totalData = New StringBuilder
        totalData.Append("Just")
        totalData.Append(Convert.ToBase64String(randomBytes))
        ' A 29-character key inserted at index 50 makes 205 characters. The index 93 for the SKU
        ' counts that shifted text, so the SKU lands inside the random part, making 208 ASCII
        ' characters.
        totalData.Insert(50, key)
        totalData.Insert(93, sku)

        unencoded = encoder.GetBytes(totalData.ToString)

        ' 208 UTF-8 bytes encode to ceil(208 / 3) * 4 = 280 Base64 characters.
        encoded = Convert.ToBase64String(unencoded)

        Return encoded

    End Function

    Private Shared Function getMd5Hash(ByVal input As String) As String
        Dim md5Hasher As MD5 = System.Security.Cryptography.MD5.Create
        ' Encoding.Default uses the system code page. For keys made only of ASCII characters, the
        ' bytes match UTF-8.
        Dim data As Byte() = md5Hasher.ComputeHash(System.Text.Encoding.Default.GetBytes(input))

        Dim sBuilder As New System.Text.StringBuilder()

        Dim i As Byte
        For Each i In data
            sBuilder.Append(i.ToString("x2"))
        Next

        Return sBuilder.ToString

    End Function

    Private Function getAdminSid() As String

        ' Builds the built-in Administrators group SID for the local machine. No domain SID is
        ' needed for this well-known type.
        Dim admin As New SecurityIdentifier(WellKnownSidType.BuiltinAdministratorsSid, Nothing)
        Return admin.ToString
    End Function

#End Region

#Region " Event Handlers "

    Private Sub Support_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SupportLinkLabel.LinkClicked
        Try
            Diagnostics.Process.Start("http://www.vendor.example/support/how-tos/installation")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LicenseRichTextBox_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles LicenseRichTextBox.LinkClicked
        Try
            ' The link text is passed to the shell as is, and any launch failure is ignored.
            Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub GetLicenseLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles GetLicenseLinkLabel.LinkClicked
        Try
            Dim form As New CommunityKeyRequestForm
            ' Shown modally. Any exception from the request form is swallowed, and this dialog
            ' stays as it was.
            form.ShowDialog()

        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
