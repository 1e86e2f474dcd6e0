''' <summary>
''' Collects settings for a new SQL Server database and creates it. On load it builds data and log
''' file specs for a default name in the system drive root and gives them to two user controls.
''' Editing the database name rewrites the specs' physical and logical names, then refreshes both
''' controls. OK can drop a same-named database first, creates the database with the current specs,
''' and can open an editor on the data source.
''' </summary>
Public Class CreateDatabaseSqlServerForm

    ''' <summary>
    ''' Set on load, renamed whenever the database name changes, and passed to CreateDatabase on OK.
    ''' </summary>
    Private _dataFs As SqlServerDatabaseBuilder.FileSpec
    Private _logFs As SqlServerDatabaseBuilder.FileSpec

    Private Sub CreateDatabaseSqlServerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim databaseName As String = "new_database"
        DatabaseTextBox.Text = databaseName

        ' The file specs start in the root of the system drive.
        Dim defaultDirectory As String = ApplicationInfo.SystemDrive() & "\"

        _dataFs = SqlServerDatabaseBuilder.CreateFilespec(databaseName, defaultDirectory, SqlServerDatabaseBuilder.FileType.Data)
        _logFs = SqlServerDatabaseBuilder.CreateFilespec(databaseName, defaultDirectory, SqlServerDatabaseBuilder.FileType.Log)
        SqlServerDataFileSpecUserControl.FileSpec = _dataFs
        SqlServerLogFileSpecUserControl.FileSpec = _logFs
    End Sub

    Private Sub IntegratedSecurityCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntegratedSecurityCheckBox.CheckedChanged

        ' While integrated security is checked the user box is disabled, and unchecking enables it
        ' again.
        Dim doEnable As Boolean = Not IntegratedSecurityCheckBox.Checked
        UserTextBox.Enabled = doEnable
    End Sub

    Private Sub DatabaseTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseTextBox.TextChanged
        ' Any exception while renaming is caught and ignored, so the specs keep whatever names
        ' they had.
        Try

            Dim databaseName As String = DatabaseTextBox.Text
            'update the filespecs with defaults based on the datbase name
            _dataFs.Filename = SqlServerDatabaseBuilder.DefaultFilename(_dataFs, databaseName)
            _dataFs.Name = SqlServerDatabaseBuilder.DefaultLogicalFilename(databaseName, _dataFs.FileType)
            _logFs.Filename = SqlServerDatabaseBuilder.DefaultFilename(_logFs, DatabaseTextBox.Text)
            _logFs.Name = SqlServerDatabaseBuilder.DefaultLogicalFilename(databaseName, _logFs.FileType)

            ' Redraws both controls so they show the new names.
            refreshFilespecs()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub refreshFilespecs()
        SqlServerDataFileSpecUserControl.Refresh()
        SqlServerLogFileSpecUserControl.Refresh()
    End Sub

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click

        Try

            Dim dataSource As New SqlServerDataSource
            dataSource.NetworkLocation.Address = ServerTextBox.Text
            dataSource.UseIntegratedSecurity = IntegratedSecurityCheckBox.Checked
            ' The user text is copied even when integrated security is on.
            dataSource.Username = UserTextBox.Text

            ' Drop runs before create, so a same-named database is removed first when asked.
            If DropExistingCheckBox.Checked Then
                SqlServerDatabaseBuilder.DropDatabase(dataSource, DatabaseTextBox.Text)
            End If
            SqlServerDatabaseBuilder.CreateDatabase(dataSource, DatabaseTextBox.Text, _dataFs, _logFs)

            ' Reached only if create did not throw.
            If GenerateNewDSCheckBox.Checked Then
                EditorFormFactory.OpenDefaultEditor(dataSource)
            End If
        Catch ex As Exception
            ' A failure in drop, create or opening the editor is logged and shown in a dialog, and
            ' the form stays open.
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Creation Error")
        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        ' Closes without creating anything.
        Me.Close()
    End Sub
End Class
