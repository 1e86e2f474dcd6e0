' Creates an empty embedded Firebird database file at the typed path and, if the check box is
' ticked, opens an editor on a new data source for it. OK runs creation first, and only a True
' result leads on to the data source step and closing the form. A declined overwrite returns
' False, and a failure is logged, shown and rethrown to the OK handler, which swallows it, so in
' both cases the form stays open. Browse only fills the path box.
Imports FirebirdSql.Data.FirebirdClient

Public Class CreateDatabaseFirebirdForm

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Try
            If buildEmbeddedFirebirdDatabase(Me.DatabaseTextBox.Text) Then
                If GenerateNewDSCheckBox.Checked Then
                    GenerateNewDS()
                End If
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub

    Private Function buildEmbeddedFirebirdDatabase(ByVal filename As String) As Boolean
        Try
            If System.IO.File.Exists(filename) Then
                If MsgBox("Overwrite existing file?", MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, "Overwrite?") <> MsgBoxResult.Ok Then
                    Return False
                End If


            End If
            Dim ds As New FirebirdEmbeddedDataSource(filename)
            Dim conn As FbConnection = ds.AccessFactory.Connection
            ' The connection string comes from an embedded data source built on the same path.
            ' 4096 is the page size, and the two True flags are forced writes and overwrite, so an
            ' existing file confirmed above is replaced.
            FbConnection.CreateDatabase(conn.ConnectionString, 4096, True, True)
            Return True
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Creation Error " & ex.Message)
            Throw ex
        End Try
    End Function

    Private Sub GenerateNewDS()
        Try
            ' Builds a fresh data source from the current text rather than reusing the one from
            ' creation, and uses the path as its description.
            Dim ds As New FirebirdEmbeddedDataSource(Me.DatabaseTextBox.Text)
            ds.Description = Me.DatabaseTextBox.Text
            EditorFormFactory.OpenDefaultEditor(ds)
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Data Source Error")
        End Try
    End Sub

    Private Sub BrowseDataSourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseDataSourceButton.Click
        Try
            If Me.BrowseOpenFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.DatabaseTextBox.Text = Me.BrowseOpenFileDialog.FileName
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CreateDatabaseFirebirdForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
