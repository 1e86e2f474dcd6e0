Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Starts the main window as "Replay.exe file" does, and reaches the Friend controls of forms.
''' </summary>
Friend Module TestProgram

    ' Mono keeps the command line that Environment.GetCommandLineArgs returns; this replaces it.
    <DllImport("__Internal")>
    Friend Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ''' <summary>Shows the main window as the program starts it with these arguments.</summary>
    Friend Function StartProgram(ByVal ParamArray args As String()) As MainForm
        Dim saved As String() = Environment.GetCommandLineArgs
        Dim cla As String() = New String() {saved(0)}.Concat(args).ToArray
        mono_runtime_set_main_args(cla.Length, cla)
        Try
            Dim f As New MainForm
            f.Show()
            Pump(Function() f.MdiChildren.Length >= 3)
            Return f
        Finally
            mono_runtime_set_main_args(saved.Length, saved)
        End Try
    End Function

    ''' <summary>A repository the main window opens without asking for a new passphrase.</summary>
    Friend Function NewRepository() As TestRepository
        Dim t As New TestRepository
        UserFavoritesFolder.Folder(t.Repository).ToString()
        Return t
    End Function

    Friend Sub Pump(ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>A Friend control, field or property of a form or control.</summary>
    Friend Function Member(ByVal o As Object, ByVal name As String) As Object
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p As PropertyInfo = o.GetType.GetProperty(name, flags, Nothing, Nothing, Type.EmptyTypes, Nothing)
        If p IsNot Nothing Then Return p.GetValue(o, Nothing)
        Return o.GetType.GetField(name, flags).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs the action, pressing in each modal window it opens the button named next, as a user
    ''' answers a message box or cancels a password prompt.
    ''' </summary>
    Friend Sub Pressing(ByVal action As Action, ByVal ParamArray buttons As String())
        Dim queue As New Queue(Of String)(buttons)
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                        If seen.Contains(f) OrElse Not f.Modal OrElse queue.Count = 0 Then Continue For
                                        seen.Add(f)
                                        Dim name As String = queue.Dequeue
                                        ButtonsOf(f).First(Function(b) b.Text.Replace("&", "") = name).PerformClick()
                                    Next
                                End Sub
            tm.Start()
            action()
        End Using
    End Sub

    Private Function ButtonsOf(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(child) ButtonsOf(child)))
    End Function

    ''' <summary>Encryption with a passphrase whose password the repository has not been given.</summary>
    Friend Function UnknownPassphrase() As EncryptionSettings
        Return New EncryptionSettings(New RepositoryObjectHandle(New RepositoryPassphraseChallenge), CryptoProvider.AES)
    End Function

    Friend Function OpenForm(ByVal title As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = title)
    End Function
End Module
