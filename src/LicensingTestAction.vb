' Runs as a custom setup action that shows a licensing dialog and records a 30-day period in files
' beside the installed assembly. Install registers an assembly resolver, draws a logo image with
' an expiry timestamp appended, then shows the dialog; OK writes the preferences file, and any
' other result aborts setup with an InstallException. Uninstall deletes both files, and every path
' goes through fullFilename.
Imports System
Imports System.Data
Imports System.Configuration.Install
Imports System.Reflection
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Collections

<RunInstaller(True)> _
    Public Class LicensingTestAction
        Inherits Installer

        Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
            MyBase.Install(savedState)
            ' An installer host loads this assembly from outside its own folder, so the assemblies
            ' beside it (System.Resources.Extensions reads the form's resources) are found here.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf resolveBesideAssembly

            drawLogo()

            Dim dialog As New LicensingForm
#If Not Debug Then
            Try
#End If
            FormHelper.CenterFormInCurrentScreen(dialog)                 'center the form
            ' Only OK continues, and the dialog's Tag is converted with CStr before being saved.
            If dialog.ShowDialog() = DialogResult.OK Then
                writeLicenseFile()
                Repository.SavePreferences(CStr(dialog.Tag))
            Else
                Throw New InstallException("Activation cancelled")
            End If

#If Not Debug Then
            Catch e As Exception

                Throw e
            End Try
#End If

        End Sub

        Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
            MyBase.Uninstall(savedState)

            'On Error, does not cancel the uninstall but this may leave rubbish !!!
            Try
                File.Delete(fullFilename("Preferences.ini"))
                ' ToStrng returns the logo image path written by drawLogo.
                File.Delete(ToStrng)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Sub
        Private Shared Function resolveBesideAssembly(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
            ' Only the simple name is kept, so a request for "Foo, Version=..." looks for Foo.dll
            ' in the assembly's folder; returning Nothing leaves the load to fail as usual.
            Dim f As String = fullFilename(New AssemblyName(args.Name).Name & ".dll")
            If File.Exists(f) Then Return Assembly.LoadFrom(f)
            Return Nothing
        End Function
        Public Shared Function fullFilename(ByVal f As String) As String
            Dim CurrentAssembly As Assembly
            CurrentAssembly = Assembly.GetExecutingAssembly()
            ' Location is the folder this assembly was loaded from, not the installer host's
            ' working directory.
            Return Path.Combine(Path.GetDirectoryName(CurrentAssembly.Location), f)
        End Function
        Private Sub writeLicenseFile()
            Dim W As StreamWriter = Nothing
            Try 'to write the license file
                ' The file is overwritten: line one holds True, line two the expiry date in the
                ' current culture's format.
                W = New StreamWriter(fullFilename("Preferences.ini"))
                W.WriteLine(True)
                W.WriteLine(Now.AddDays(30))
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                If Not W Is Nothing Then W.Close()
            End Try
        End Sub
#Region " Logo draw "
        Private Sub drawLogo()
            Dim bmp As New Bitmap(64, 64)
            Dim g As Graphics = Graphics.FromImage(bmp)

            ' With 64 pixels, blockSize is 16 and offset 4, so circles start at 4, 24 and 44 and
            ' the last ends at 60.
            Dim blockSize As Integer = bmp.Width / 4
            Dim offset As Integer = blockSize \ 4
            g.FillRectangle(Brushes.White, 0, 0, bmp.Width, bmp.Height)

            Dim ellipseBrushes() As Brush = New Brush() {New SolidBrush(Color.Black), New SolidBrush(Color.FromArgb(255, 99, 205, 246)), New SolidBrush(Color.FromArgb(255, 88, 181, 165))}
            For x As Integer = 0 To 2
                For y As Integer = 0 To 2
                    Dim r As New Rectangle((x * blockSize) + (offset * (x + 1)), (y * blockSize) + (offset * (y + 1)), blockSize, blockSize)
                    ' The brush is picked by y, so each row has one colour.
                    g.FillEllipse(ellipseBrushes(y), r)
                Next
            Next

            Dim b As Integer = 32
            Dim chars() As Char = "ogoL".ToCharArray
            Array.Reverse(chars)

            ' FileMode.Create replaces any existing image.
            Dim fs As New FileStream(ToStrng(), FileMode.Create, FileAccess.Write)
            bmp.Save(fs, Imaging.ImageFormat.Jpeg)

            Dim bytestore() As Byte = BitConverter.GetBytes(Now.AddHours(30 * 24).ToBinary)
            fs.Write(bytestore, 0, bytestore.Length)
            fs.Close()
        End Sub

        Private Function ToStrng() As String
            Dim b As Integer = 32
            Dim chars() As Char = "ogoL".ToCharArray
            Array.Reverse(chars)
            ' b * 2 gives the 64 in the file name.
            Return fullFilename(New String(chars) & (b * 2).ToString & ".jpg")
        End Function

#End Region
    End Class
