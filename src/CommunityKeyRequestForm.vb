' Requests a Community Edition license key. The email is fixed to 50 characters and embedded with
' the SKU inside random Base64 text, which is encoded again and sent in a query string to the
' vendor's REST server. Success requires an XML status element equal to four characters picked
' from an MD5 hash of the padded email. Any other reply, or any exception, shows the support
' message.
Imports System.Security.Cryptography
Imports System.Text

Public Class CommunityKeyRequestForm

    Private Sub CommunityKeyRequestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting both limits to the load-time size prevents the dialog from being resized.
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
    End Sub


    Private Function buildParam(ByVal key As String, ByVal sku As String) As String
        Dim utf8 As New UTF8Encoding()
        ' The array bound 127 gives 128 bytes, which Base64-encode to 172 characters, so the text
        ' is 176 characters after "Just".
        Dim randomBytes(127) As Byte
        Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()
        rng.GetBytes(randomBytes)

        Dim builder As New StringBuilder
        builder.Append("Just")                 '4 chars
        builder.Append(Convert.ToBase64String(randomBytes))
        ' Inserting the 50-character key at index 50 gives 226 characters; the SKU then goes in at
        ' 113, 13 characters past the key's end, for 229 in total.
        builder.Insert(50, key)                '50 chars
        builder.Insert(113, sku)               '3 chars

        Dim encodedBytes As Byte() = utf8.GetBytes(builder.ToString)
        Dim outString As String = Convert.ToBase64String(encodedBytes)
        Return outString
    End Function

    ' http://msdn.microsoft.com/en-us/library/system.security.cryptography.md5.aspx
    Private Shared Function getMd5Hash(ByVal input As String) As String
        ' The hash is written as lowercase hex, 32 characters, and the input is read with
        ' Encoding.Default, so non-ASCII text depends on the machine's code page.
        Dim md5Hash As MD5 = MD5.Create()
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.Default.GetBytes(input))

        Dim builder As New StringBuilder()

        For Each b As Byte In data
            builder.Append(b.ToString("x2"))
        Next
        Return builder.ToString()
    End Function

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Try
            Dim sku As String = "003"  ' Community Edition SKU='003' 3 fixed chars
            ' Padding then cutting makes the key exactly 50 characters: a 12-character email gets
            ' 38 trailing spaces, and a longer one is truncated.
            Dim key As String = Me.EmailTextBox.Text.PadRight(50).Substring(0, 50)  ' 50 chars
            Dim param As String = buildParam(key, sku)
            Dim url As String = "http://www.vendor-site.example/rest_server.php?method=keyrequest&param=" + param

            ' A download failure or a reply that is not XML throws into the catch and shows the
            ' error message.
            Dim serverResult As String = LicensingForm.GetPageAsString(url)
            Dim xd As New System.Xml.XmlDocument
            xd.LoadXml(serverResult)

            Dim hash As String = getMd5Hash(key + "ctl")
            ' The expected status is hash characters 7, 6, 18 and 2, in that order, of the padded
            ' key plus "ctl".
            Dim encStr As String = hash(7) + hash(6) + hash(18) + hash(2)

            Dim xnl As System.Xml.XmlNodeList
            xnl = xd.GetElementsByTagName("status")
            ' Each matching status element reports success and closes the form, each non-matching
            ' one shows the error, and a reply with no status elements shows nothing.
            For Each elm As System.Xml.XmlNode In xnl
                If Not elm.InnerText Is Nothing AndAlso elm.InnerText = encStr Then
                    MsgBox("License request submitted successfully, please check your email.", MsgBoxStyle.Information, "License request submitted")
                    Me.Close()
                Else
                    Booooom()
                End If
            Next
        Catch ex As Exception
            Booooom()
        End Try

    End Sub

    Private Sub Booooom()
        Dim msg As New Text.StringBuilder
        msg.Append("There was an error submitting your license request." + Chr(13) + Chr(10))
        msg.Append("Please contact Support on http://vendor-site.example/support")
        MsgBox(msg.ToString, MsgBoxStyle.OkOnly, "Error submitting license request")
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub
End Class
