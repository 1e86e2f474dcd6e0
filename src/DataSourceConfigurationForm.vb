''' <summary>
''' Edits one DataSource object in a form whose panels are shown or hidden by which capability
''' interfaces and classes that object has. On load, configureForm copies the object's values into
''' the visible controls, and configureDataSource later copies the control values back into a given
''' DataSource. OK runs configureDataSource on the live object, while Test Connection runs it on a
''' clone, so testing leaves the edited object unchanged. Unless CloseAsDialog is True, OK also
''' verifies the connection, asks whether to continue if that fails, persists the object, refreshes
''' the main window's data source list and opens a browser for it when verification succeeded. The
''' Advanced tab, a property grid bound to the same object, is kept only at the Trace level.
''' </summary>
Public Class DataSourceConfigurationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The object being edited. configureForm reads it without a Nothing check, so any failure
    ''' there is caught by the Load handler.
    ''' </summary>
    Private _ds As DataSource
    Private _rep As Repository
    ''' <summary>
    ''' Set only when OK is pressed, so the DataSource property returns Nothing after Cancel or any
    ''' other close.
    ''' </summary>
    Private _dataSourceResult As DataSource

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so the controls exist before the field is set.
    ''' </summary>
    Sub New(ByVal ds As DataSource)
        Me.New()
        Me._ds = ds
    End Sub

    Sub New(ByVal ds As DataSource, ByVal rep As Repository)
        Me.New(ds)
        Me._rep = rep
    End Sub

    Private Sub DataSourceConfigurationForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Removing the page takes it off the tab strip entirely, so it can never be selected
            ' and the property grid is never bound below Trace level.
            If TraceLog.TraceDetail <> TraceLog.TraceDetailLevel.Trace Then
                MainTabControl.TabPages.Remove(AdvancedTabPage)
            End If
            configureForm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub updatePropGrid()
        ConnectionPropertyGrid.SelectedObject = _ds
    End Sub

    ' Populate the dialog with the metadata in
    ' the _ds object.  Do this for all applicable
    ' properties.
    Private Sub configureForm()
        ' Each ConfigurePanel call brings its panel to the front of the z-order, and Windows Forms
        ' docks front-most controls last, so panels configured later stack beneath earlier ones in
        ' the order of these blocks.
        configureAdvancedTab()
        DescPanel.Dock = DockStyle.Top
        DescriptionTextBox.Text = _ds.Description
        ' The tests are independent, so one object implementing several interfaces shows several
        ' panels at once.
        If TypeOf (_ds) Is IUsername Then
            Dim ds As IUsername = _ds
            UserTextBox.Text = ds.Username
            UserTextBox.Enabled = True
            ConfigurePanel(UsernamePanel)
        Else
            UsernamePanel.Visible = False
        End If
        If TypeOf (_ds) Is ICatalog Then
            Dim ds As ICatalog = _ds
            CatalogTextBox.Text = ds.Catalog
            CatalogTextBox.Enabled = True
            ConfigurePanel(CatalogPanel)
        Else
            CatalogPanel.Visible = False
        End If
        If TypeOf (_ds) Is IDatabase Then
            Dim ds As IDatabase = _ds
            DatabaseTextBox.Text = ds.Database
            DatabaseTextBox.Enabled = True
            ConfigurePanel(DatabasePanel)

        Else
            DatabasePanel.Visible = False
        End If
        If TypeOf (_ds) Is IFileSystemDataSource Then
            Dim ds As IFileSystemDataSource = _ds
            FilenameTextBox.Text = ds.DataSourcePath.Path
            FilenameTextBox.Enabled = True
            BrowseButton.Enabled = True
            ConfigurePanel(FilePanel)
            ' Both the text and its label come from the DataSourcePath object, so the label
            ' reflects the kind of path being edited.
            FilenameLabel.Text = ds.DataSourcePath.PathTypeDesciption
        Else
            FilePanel.Visible = False
        End If
        ' This checkbox has no panel to hide; when the interface is absent it keeps its designer
        ' state.
        If TypeOf (_ds) Is IIntegratedSecurity Then
            Dim ds As IIntegratedSecurity = _ds
            IntegratedSecurityCheckBox.Checked = ds.UseIntegratedSecurity
            IntegratedSecurityCheckBox.Enabled = True
        End If
        If TypeOf (_ds) Is INetworkLocation Then
            Dim ds As INetworkLocation = _ds
            ServerTextBox.Text = ds.NetworkLocation.Address
            PortTextBox.Text = ds.NetworkLocation.Port
            ServerTextBox.Enabled = True
            PortTextBox.Enabled = True
            ConfigurePanel(NetworkPanel)
        Else
            NetworkPanel.Visible = False
        End If
        If TypeOf (_ds) Is GenericDataSource Then
            Dim ds As GenericDataSource = _ds
            GenericConnectionTextBox.Text = ds.ProviderString

            GenericProviderComboBox.Items.Clear()
            GenericProviderComboBox.Items.Add(Replay.DataSource.DriverTypeOle)
            GenericProviderComboBox.Items.Add(Replay.DataSource.DriverTypeODBC)
            ' Items were added as OLE then ODBC, so any provider type other than the OLE constant
            ' selects index 1; an unrecognized value shows as ODBC and is saved as ODBC if OK is
            ' pressed unchanged.
            If ds.ProviderType = Replay.DataSource.DriverTypeOle Then
                GenericProviderComboBox.SelectedIndex = 0
            Else
                GenericProviderComboBox.SelectedIndex = 1
            End If
            PasswordTokenTextBox.Text = ds.ProviderStringPasswordToken

            ConfigurePanel(GenericPanel)

        Else
            GenericPanel.Visible = False
        End If

        If TypeOf (_ds) Is ExcelDataSource Then
            Dim ds As ExcelDataSource = _ds
            ' NumericUpDown.Value throws when the version lies outside Minimum and Maximum, which
            ' ends configureForm here and leaves the later blocks unrun.
            ExcelVersionNumericUpDown.Value = ds.SheetVersion
            ExcelHearderRowCheckBox.Checked = ds.HeaderRow
            ConfigurePanel(ExcelPanel)

        Else
            ExcelPanel.Visible = False
        End If
        ' SQL Server sources label this field Catalog; every other source labels it Database.
        If TypeOf (_ds) Is SqlServerDataSource Then
            CatalogPanelCatalogLable.Text = "Catalog"
        Else
            CatalogPanelCatalogLable.Text = "Database"
        End If
    End Sub

    Private Sub ConfigurePanel(ByVal p As Panel)
        p.Dock = DockStyle.Top
        p.BringToFront()
    End Sub

    ''' <summary>
    ''' Only matters at Trace level, since at other levels the Load handler has already removed the
    ''' page.
    ''' </summary>
    Private Sub configureAdvancedTab()
        Dim advancedAccess As Boolean = _
            (TraceLog.TraceDetail = TraceLog.TraceDetailLevel.Trace)

        AdvancedTabPage.Enabled = advancedAccess
    End Sub

    ''' <summary>
    ''' Mirrors configureForm's tests in reverse. Assignments run in order, so if one throws, the
    ''' earlier ones stay applied to ds and the rest are skipped.
    ''' </summary>
    Private Sub configureDataSource(ByVal ds As DataSource)
        Try
            ds.Description = DescriptionTextBox.Text

            If TypeOf ds Is IUsername Then
                Dim uds As IUsername = ds
                uds.Username = UserTextBox.Text
            End If

            If TypeOf ds Is IDatabase Then
                Dim ids As IDatabase = ds
                ids.Database = DatabaseTextBox.Text
            End If
            If TypeOf ds Is ICatalog Then
                Dim ids As ICatalog = ds
                ids.Catalog = CatalogTextBox.Text
            End If

            ' The path is written back only for objects deriving from FileSystemDataSource, a
            ' narrower test than the IFileSystemDataSource check used when filling the form.
            If TypeOf ds Is FileSystemDataSource Then
                Dim fs As FileSystemDataSource = ds
                fs.DataSourcePath.Path = FilenameTextBox.Text
            End If

            If TypeOf ds Is IIntegratedSecurity Then
                Dim uds As IIntegratedSecurity = ds
                uds.UseIntegratedSecurity = IntegratedSecurityCheckBox.Checked
            End If

            If TypeOf ds Is INetworkLocation Then
                Dim uds As INetworkLocation = ds
                uds.NetworkLocation.Address = ServerTextBox.Text
                uds.NetworkLocation.Port = PortTextBox.Text
            End If


            If TypeOf ds Is GenericDataSource Then
                Dim gds As GenericDataSource = ds

                gds.ProviderString = GenericConnectionTextBox.Text
                ' SelectedItem is one of the two driver-type constants added in configureForm.
                gds.ProviderType = GenericProviderComboBox.SelectedItem
                gds.ProviderStringPasswordToken = PasswordTokenTextBox.Text
            End If

            If TypeOf ds Is ExcelDataSource Then
                Dim esd As ExcelDataSource = ds

                ' Convert.ToInt32 on a Decimal rounds to the nearest even integer, e.g. 10.5 gives
                ' 10 and 11.5 gives 12.
                esd.SheetVersion = Convert.ToInt32(ExcelVersionNumericUpDown.Value)
                esd.HeaderRow = ExcelHearderRowCheckBox.Checked
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When True, OK only applies the edits, records the result and closes, skipping verification,
    ''' persistence and refresh.
    ''' </summary>
    Public CloseAsDialog As Boolean

    ''' <summary>
    ''' Picks a folder or file dialog from the path's type; the choice only fills the text box and
    ''' reaches the object on OK.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            If TypeOf _ds Is IFileSystemDataSource Then
                Dim dsp As DataSourcePath = CType(_ds, IFileSystemDataSource).DataSourcePath
                Dim fs As FileSystemDataSource = _ds

                If TypeOf dsp Is DataSourceDirectoryPath Then
                    If FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
                        FilenameTextBox.Text = FolderBrowserDialog.SelectedPath
                    End If
                ElseIf TypeOf dsp Is DataSourceFilePath Then
                    BrowseOpenFileDialog.Filter = BrowseOpenFileDialogFilter()
                    If BrowseOpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
                        FilenameTextBox.Text = BrowseOpenFileDialog.FileName
                    End If


                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Later matches overwrite earlier ones; an Excel source yields "Excel|*.xls|All Files
    ''' (*.*)|*.*" as description and pattern pairs.
    ''' </summary>
    Private Function BrowseOpenFileDialogFilter() As String
        Dim fs As String = Nothing

        If TypeOf _ds Is FirebirdEmbeddedDataSource Then
            fs = "Firebird (*.fdb)|*.fdb"
        End If
        If TypeOf _ds Is ExcelDataSource Then
            fs = "Excel|*.xls"
        End If
        If TypeOf _ds Is SqlServerCompactDataSource Then
            fs = "Sql Server Compact (*.sdf)|*.sdf"
        End If

        If Not fs Is Nothing Then
            Return fs & "|All Files (*.*)|*.*"
        Else
            Return "All Files (*.*)|*.*"
        End If

    End Function

    Public ReadOnly Property DataSource() As DataSource
        Get
            Return _dataSourceResult
        End Get
    End Property

    ''' <summary>
    ''' Edits are applied to _ds and the result recorded before verification, so declining to
    ''' continue after a failure exits without persisting or closing, yet the changes already sit on
    ''' _ds.
    ''' </summary>
    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Try
            configureDataSource(_ds)
            DialogResult = Windows.Forms.DialogResult.OK
            _dataSourceResult = _ds
            If Not CloseAsDialog Then
                Dim success As Boolean
                Try
                    ' If verification throws and the user chooses to continue, success stays
                    ' False: the source is still persisted, but no browser is opened.
                    _ds.AccessFactory().VerifyConnection()
                    success = True
                Catch ex2 As PasswordChallengeCancelledException
                    ' A cancelled password prompt gets its own question, separate from a general
                    ' connection failure.
                    If MessageBoxes.DataSourceConnectionFailedPasswordCancelledContinueYesNo(_ds) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                Catch ex As Exception

                    If MessageBoxes.DataSourceConnectionFailedYesNo(_ds, ex) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                End Try
                _ds.Persist()
                ApplicationInfo.MainMDIWindow.AllDataSourcesRefresh()
                If success Then
                    EditorFormFactory.OpenDataSourceBrowser(_ds)
                End If
            End If
            Me.Close()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TestConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestConnectionButton.Click
        Try
            ' Testing a clone keeps untested edits off _ds, so Cancel after a test still leaves
            ' the original unchanged.
            Dim ds As DataSource = _ds.Clone()
            configureDataSource(ds)
            ds.GUITestConnection()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub MainTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTabControl.SelectedIndexChanged
        ' The grid edits _ds directly, and its changes aren't copied into the text boxes, so
        ' pressing OK afterwards overwrites every property configureDataSource writes with the
        ' control values.
        If MainTabControl.SelectedTab Is AdvancedTabPage Then
            updatePropGrid()
        End If
    End Sub

    Private Sub BrowseDataSourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseDataSourceButton.Click
        Try
            ' Uses whatever filter the dialog last held, from BrowseButton or the designer, and
            ' fills the database field rather than the file path.
            If BrowseOpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
                DatabaseTextBox.Text = BrowseOpenFileDialog.FileName
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub DataSourceConfigurationForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub


    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged


    End Sub

    Private Sub populateTitleText()
        Try
            Me.Text = _ds.Description & " " & _ds.ToString
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ExcelVersionNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelVersionNumericUpDown.ValueChanged

    End Sub

    Private Sub ExcelVersionContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ExcelVersionContextMenuStrip.Opening
        Try


            ' Rebuilt on each opening; each item's Tag carries its ExcelVersion for
            ' excelKnownVersionClick to read back.
            ExcelVersionContextMenuStrip.Items.Clear()
            For Each ev As ExcelDataSource.ExcelVersion In ExcelDataSource.KnownExcelVersions
                Dim t As ToolStripItem = ExcelVersionContextMenuStrip.Items.Add(ev.Description, Nothing, AddressOf excelKnownVersionClick)
                t.Tag = ev
            Next
        Catch ex As Exception

        End Try


    End Sub

    Private Sub excelKnownVersionClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim versionNumber As ExcelDataSource.ExcelVersion = DirectCast(CType(sender, ToolStripMenuItem).Tag, ExcelDataSource.ExcelVersion)
            ' Going through the control means the value reaches the object only on OK; an
            ' out-of-range FileVersion throws here.
            ExcelVersionNumericUpDown.Value = versionNumber.FileVersion
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowDriversButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDriversButton.Click
        Try
            ' Separate Try blocks let the ODBC window open even if enumerating OLE providers
            ' fails; both windows become MDI children of this form's parent.
            Dim olets As DataTable = OleDriverHelper.SearchOleDbProviders()
            Dim frm As Form = EditorFormFactory.CreateDefaultEditorForm("Ole Drivers", olets)
            frm.MdiParent = MdiParent
            frm.Show()
        Catch ex As Exception

        End Try
        Try
            Dim odbcDrivers As DataTable = ODBCDriverHelper.SearchODBCProviders()
            Dim frm As Form = EditorFormFactory.CreateDefaultEditorForm("ODBC Drivers", odbcDrivers)
            frm.MdiParent = MdiParent
            frm.Show()
        Catch ex As Exception

        End Try
    End Sub
End Class
