Option Explicit On
Option Strict On

Public Class BulkEncryptionForm
    Private _rep As Repository
    Private _initrhc As RepositoryObjectHandleCollection

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByVal rep As Repository)
        Me.New()
        _rep = rep
    End Sub
    Public Sub New(ByVal rep As Repository, ByVal rhc As RepositoryObjectHandleCollection)
        Me.New(rep)
        _initrhc = rhc
    End Sub
    Private Sub BulkEncryptionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.PopulateForm(_rep)

            Dim rf As New RepositoryFolder
            ' Without a handle collection (the constructor that takes only a repository) the
            ' source folder starts empty, so Convert processes nothing.
            If Not _initrhc Is Nothing Then rf.Merge(_initrhc)
            Me.SourceRepositoryFolderControl.Folder = rf

        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            ConvertButton.Enabled = False
        End Try
    End Sub

    Private Sub ConvertButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConvertButton.Click
        Try
            'convert
            Dim es As EncryptionSettings
            es = Me.TargetRepositoryObjectEncryptionSettingsPropertiesUserControl.EncryptionSettings

            Dim count As Integer
            Dim errorcount As Integer

            ' Each item has its own Try, so one failure is counted in errorcount and the loop
            ' moves on to the next item.
            For Each r As RepositoryObjectHandle In Me.SourceRepositoryFolderControl.Folder.Items
                Try
                    Dim ro As RepositoryObject
                    ro = Me._rep.GetObject(r)
                    ' Passphrase challenge objects are left unchanged but still add to count,
                    ' because the increment follows both branches.
                    If TypeOf ro Is RepositoryPassphraseChallenge Then
                        'ignore.
                    Else
                        _rep.ChangeEncryptionSettings(ro, es)
                    End If
                    count += 1
                Catch ex As PasswordChallengeCancelledException
                    Throw
                Catch ex As Exception
                    'means that the object is not present in this repository.
                    TraceLog.LogError("Error converting" & r.Description & "(" & r.Identifier & ")")
                    TraceLog.Log(ex)
                    errorcount += 1
                End Try
            Next
            ' The form closes only after the summary has been shown.
            MsgBox("Conversion completed, " & count.ToString() & " objects converted, " & errorcount.ToString() & " failures", MsgBoxStyle.Information, "Conversion completed")
            Me.Close()


        Catch ex As PasswordChallengeCancelledException
            ' A cancelled challenge, inside or outside the per-item loop, ends the conversion here.
            MessageBoxes.PassphraseCanceled()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
