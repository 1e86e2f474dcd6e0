''' <summary>
''' Lists the data sources whose passwords are held in DataSource.PasswordCache and lets the user
''' drop the cached passwords of selected entries. Load, the refresh button and each removal all go
''' through populateForm, which rebuilds the list from the cache so the view matches it after a
''' change. Deletion first asks for confirmation, then removes the password of each selected source
''' and reloads the list.
''' </summary>
Public Class DataSourcePasswordCacheForm

    Private Sub DataSourcePasswordCacheForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.populateForm()
    End Sub

    Private Sub populateForm()
        Me.populateSourceList()
    End Sub

    Private Sub populateSourceList()
        Try
            ' EndUpdate sits in Finally so the list resumes redrawing even when filling it throws.
            Me.DataSourcesListView.BeginUpdate()
            Me.DataSourcesListView.Items.Clear()
            For Each s As DataSource In DataSource.PasswordCache
                Dim li As ListViewItem = ListViewHelper.CreateListItem(s.Description & "(" & s.ToString & ")", s, 0)
                Me.DataSourcesListView.Items.Add(li)
            Next
            ListViewHelper.SetColumnWidths(Me.DataSourcesListView)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.DataSourcesListView.EndUpdate()
        End Try
    End Sub

    Private Sub clearCache()
        Try
            DataSource.ClearPasswordCache()
            Me.populateForm()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub clearDataSourcePasswords()
        Try
            ' Nothing is removed unless the user confirms.
            If MessageBoxes.ClearDataSourcePasswordCache() Then
                For Each li As ListViewItem In Me.DataSourcesListView.SelectedItems
                    DataSource.RemovePassword(CType(li.Tag, DataSource))
                Next
                Me.populateForm()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The list is reloaded after an error so it shows any removals that succeeded before
            ' the failure.
            Me.populateForm()
        End Try
    End Sub

    Private Sub FormCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCloseButton.Click
        Me.Close()
    End Sub

    Private Sub RefreshToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripButton.Click
        Me.populateForm()
    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
        Me.clearDataSourcePasswords()
    End Sub
End Class
