''' <summary>
''' Presents a grouped list of data source templates and turns the chosen one into a new connection
''' that is edited in a separate configuration form. Loading fills the list, and each selection
''' change enables or disables OK through IsSelectionAllowed. OK and double-click both go through
''' acceptSelection, which repeats that check, clones the selected item's template, opens
''' DataSourceConfigurationForm with the repository given at construction, and closes this form. The
''' clone is exposed through the DataSource property, which stays Nothing until a selection is
''' accepted.
''' </summary>
Public Class DataSourceTemplateForm

    Private Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The repository is used only when it is handed on to the configuration form in
    ''' acceptSelection.
    ''' </summary>
    Sub New(ByVal rep As Repository)
        Me.New()
        _rep = rep
    End Sub

    Private _userPropertiesFormShapeName As String = "NewConnectionForm"
    Private _rep As Repository

    Private ListPaidGroup As New ListViewGroup("Full", "Full Editions")

    Private ListCommunityGroup As New ListViewGroup("Community", "Community Edition")

    Private Sub DataSourceTemplateForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The size at load becomes the minimum, so the user can enlarge the form but not shrink it
        ' below its designed layout.
        Me.MinimumSize = Me.Size
        populateConnectionList()
    End Sub

    Private Sub populateConnectionList()
        Try
            With ConnectionsListView.Items
                .Add(createListItem("SQL Server", New SqlServerDataSource, 0))
                .Add(createListItem("Oracle", New OracleDataSource, 0))
                .Add(createListItem("Access", New AccessDataSource, 0))
                .Add(createListItem("Text", New TextDataSource, 1))
                .Add(createListItem("Excel", New ExcelDataSource, 2))
                .Add(createListItem("DB2", New DB2DataSource, 0))
                .Add(createListItem("Teradata", New TeradataDataSource, 0))
                .Add(createListItem("Generic", New GenericDataSource, 3))
                .Add(createListItem("Sql Server Compact", New SqlServerCompactDataSource, 0))
                .Add(createListItem("PostgreSQL", New PostgreSQLDataSource, 0))
                ' The count here is 10, so indexes 0 to 9 go to the Full group, and MySql (index
                ' 10) and the two Firebird entries go to the Community group.
                Dim endOfListPaidGroup As Integer = .Count
                .Add(createListItem("MySql", New MySqlDataSource, 0))
                .Add(createListItem("Firebird", New FirebirdDataSource, 0))
                .Add(createListItem("Firebird Embedded", New FirebirdEmbeddedDataSource, 4))
                ConnectionsListView.Groups.Add(ListCommunityGroup)
                ConnectionsListView.Groups.Add(ListPaidGroup)
                ' Groups are assigned by insertion index before sorting is turned on, so the
                ' boundary captured above still matches the order in which items were added.
                For i As Integer = 0 To .Count - 1
                    If i < endOfListPaidGroup Then
                        .Item(i).Group = ListPaidGroup
                    Else
                        .Item(i).Group = ListCommunityGroup
                    End If
                Next
                ConnectionsListView.ShowGroups = True
                ConnectionsListView.Sorting = SortOrder.Ascending
                ' The item selected here is whichever sorts first, not necessarily SQL Server.
                ConnectionsListView.Items(0).Selected = True
            End With
        Catch ex As Exception
            ' whatever, something to do with the license, we will 
            ' do our best.
        End Try
    End Sub

    Private Function createListItem( _
        ByVal text As String, _
        ByVal tag As Object, _
        ByVal imageindex As Integer) As ListViewItem
        Dim result As ListViewItem = createListItem(text, tag)
        result.ImageIndex = imageindex
        ' The same index is used for both the normal image and the state image.
        result.StateImageIndex = imageindex
        Return result
    End Function

    Private Function createListItem( _
        ByVal text As String, _
         ByVal tag As Object) As ListViewItem
        Dim result As New ListViewItem(text)
        result.Tag = tag
        Return result
    End Function

    Private Sub FormOKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        acceptSelection()
    End Sub

    Private Sub acceptSelection()
        Try
            ' The check is repeated here because a double-click reaches this method without going
            ' through the OK button's enabled state.
            If Not IsSelectionAllowed() Then Exit Sub
            Dim selectedItem As ListViewItem = ConnectionsListView.SelectedItems.Item(0)
            Dim definition As DataSource = DirectCast(selectedItem.Tag, DataSource)
            ' Edits made in the configuration form go to the clone, so the template held in the
            ' list item's Tag is left unchanged.
            _dataSource = DirectCast(definition.Clone(), DataSource)
            ' For example, selecting "MySql" gives the description "New MySql Connection".
            _dataSource.Description = "New " & selectedItem.Text & " Connection"
            Dim configform As New DataSourceConfigurationForm(_dataSource, _rep)
            configform.MdiParent = Me.MdiParent
            configform.Show()
            configform.TopMost = True
            Me.Close()
        Catch ex As Exception
            ' Any failure is reported here, and because Close is never reached the form stays open
            ' so the user can try again.
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public ReadOnly Property DataSource() As DataSource
        Get
            Return _dataSource

        End Get
    End Property

    Private _dataSource As DataSource

    Private Sub FormCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        ' DataSource is still Nothing at this point, so a caller that checks the dialog result
        ' sees Cancel with no connection.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ConnectionsListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectionsListView.DoubleClick
        acceptSelection()
    End Sub

    Private Sub DataSourceTemplateForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub ConnectionsListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectionsListView.SelectedIndexChanged
        FormOKButton.Enabled = IsSelectionAllowed()
    End Sub

    Private Function IsSelectionAllowed() As Boolean
        If ConnectionsListView.SelectedItems.Count = 0 Then Return False
        ' Only the first selected item is checked. Items in the Full group are shown but can never
        ' be accepted.
        Return ConnectionsListView.SelectedItems(0).Group Is ListCommunityGroup
    End Function
End Class
