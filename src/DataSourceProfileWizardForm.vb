' Lets the user queue profiling actions for selected columns of one data source, then runs them
' into a new repository folder and shows a rich-text report. The repository, data source and
' columns come in through the second constructor; Load fills the column list from them. Each
' link-label handler loops over the selected columns, calls a build method that appends one action
' to _actions, and then rebuilds the action list in its Finally block. The Delete key removes
' queued actions. GoButton_Click sorts and executes the actions against one shared context,
' persists their results into the folder, opens it and shows the collected report.
Imports System.Text

Public Class DataSourceProfileWizardForm

    Private _rep As Repository
    Private _ds As DataSource
    Private _columns As AnsiMetaDataObjectCollection
    ''' <summary>
    ''' Queued actions in the order they were added; the action list view is rebuilt from it.
    ''' Clicking the same link twice for a column queues two actions.
    ''' </summary>
    Private _actions As New ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Me.New() runs InitializeComponent first, so controls exist before the fields are set; Load
    ''' then needs _ds set and at least one column, or it logs the exception and leaves the lists
    ''' empty.
    ''' </summary>
    Public Sub New(ByVal rep As Repository, ByVal ds As DataSource, ByVal columns As AnsiMetaDataObjectCollection)
        Me.New()
        _rep = rep
        _ds = ds
        _columns = columns
    End Sub

    Private Sub DataSourceProfileWizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The default text is the first column's Object value plus " Profile"; GoButton_Click
            ' uses this text as the new folder's name.
            DescriptionTextBox.Text = CType(_columns(0), AnsiMetaDataObject).Object + " Profile"
            SourceLeftDescTextBox.Text = _ds.Description
            ListViewHelper.AddListViewKeyboardSelectAllHandler(ColumnsListView)
            populateColumnListView()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub populateColumnListView()
        With ColumnsListView
            Try
                .BeginUpdate()
                ' Clear removes the header columns as well as the items, so both columns are added
                ' again on every call.
                .Clear()
                .Columns.Add("Column", -1, HorizontalAlignment.Left)
                .Columns.Add("Data Type", -1, HorizontalAlignment.Left)
                For Each column As AnsiMetaDataObject In _columns
                    ' The column object is kept as the item's Tag with image index 0; the link
                    ' handlers cast Tag back to AnsiMetaDataObject to build actions.
                    Dim li As System.Windows.Forms.ListViewItem = .Items.Add(ListViewHelper.CreateListItem(column.Column, column, 0))
                    li.SubItems.Add(column.DataType)
                Next
                ListViewHelper.SetColumnWidths(ColumnsListView)
            Catch ex As Exception
                'Ignore error
            Finally
                ' EndUpdate sits in Finally so it pairs with BeginUpdate even when filling fails
                ' partway, leaving the control able to repaint.
                .EndUpdate()
            End Try
        End With
    End Sub

    Private Sub populateActionListView()
        With ActionsListView
            Try
                .BeginUpdate()
                .Clear()
                .Columns.Add("Action", -1, HorizontalAlignment.Left)
                For Each action As ProfileWizardAction In _actions
                    Dim index As Integer
                    ' TypeOf also matches types derived from LOVProfileWizardAction, which get
                    ' image 1; any other action gets image 2.
                    If TypeOf (action) Is LOVProfileWizardAction Then
                        index = 1
                    Else
                        index = 2
                    End If
                    ' The action itself is the Tag, so deleteSelectedActions can remove that exact
                    ' instance from _actions.
                    Dim li As System.Windows.Forms.ListViewItem = .Items.Add(ListViewHelper.CreateListItem(action.Description, action, index))
                Next
                ListViewHelper.SetColumnWidths(ActionsListView)
            Catch ex As Exception
                'Ignore error
            Finally
                .EndUpdate()
            End Try
        End With
    End Sub

    Private Sub LOVLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LOVLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                buildLOV(CType(item.Tag, AnsiMetaDataObject))
            Next
        Catch ex As Exception
        Finally
            ' Refreshing in Finally shows any actions queued before a failing cast; the exception
            ' itself is dropped.
            populateActionListView()
        End Try
    End Sub

    Public Sub buildLOV(ByVal col As AnsiMetaDataObject)
        Dim action As ProfileWizardAction = New LOVProfileWizardAction(_ds, col)
        _actions.Add(action)
    End Sub

    Private Sub LOVAnalyseLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LOVAnalyseLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                ' CInt rounds the up-down's Decimal value to the nearest integer, so 7.6 becomes
                ' 8.
                buildLOVIfLessThan(CType(item.Tag, AnsiMetaDataObject), CInt(LOVLimitNumericUpDown.Value))
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Public Sub buildLOVIfLessThan(ByVal col As AnsiMetaDataObject, ByVal equalOrLessThan As Integer)
        Dim action As ProfileWizardAction = New LOVProfileWizardAnalyzingAction(_ds, col, equalOrLessThan)
        _actions.Add(action)
    End Sub

    Private Sub LOVDuplicatesLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LOVDuplicatesLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                buildDupLOV(CType(item.Tag, AnsiMetaDataObject))
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Public Sub buildDupLOV(ByVal col As AnsiMetaDataObject)
        ' Builds the same action type as buildLOV but passes two extra integers, 0 and 1;
        ' buildUniqueLOV passes 2 and 0 instead.
        Dim action As LOVProfileWizardAction = New LOVProfileWizardAction(_ds, col, 0, 1)
        _actions.Add(action)
    End Sub

    Private Sub LOVUniqueLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LOVUniqueLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                buildUniqueLOV(CType(item.Tag, AnsiMetaDataObject))
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Public Sub buildUniqueLOV(ByVal col As AnsiMetaDataObject)
        Dim action As LOVProfileWizardAction = New LOVProfileWizardAction(_ds, col, 2, 0)
        _actions.Add(action)
    End Sub

    Private Sub LOVPatternLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LOVPatternLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                buildPatternLOV(CType(item.Tag, AnsiMetaDataObject))
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Public Sub buildPatternLOV(ByVal col As AnsiMetaDataObject)
        Dim action As LOVProfileWizardPatternAction = New LOVProfileWizardPatternAction(_ds, col)
        _actions.Add(action)
    End Sub

    Private Sub SQlNullLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SQlNullLinkLabel.LinkClicked
        Try
            For Each item As ListViewItem In ColumnsListView.SelectedItems
                buildIsNullSql(CType(item.Tag, AnsiMetaDataObject))
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Public Sub buildIsNullSql(ByVal col As AnsiMetaDataObject)
        Dim action As SQLColIsNullAction = New SQLColIsNullAction(_ds, col)
        _actions.Add(action)
    End Sub

    Private Sub deleteSelectedActions()
        Try
            For Each item As ListViewItem In ActionsListView.SelectedItems
                ' Remove drops the first element equal to the Tag, which is the instance stored in
                ' _actions. The list view is only rebuilt afterwards, so SelectedItems is not
                ' changed during the loop.
                _actions.Remove(item.Tag)
            Next
        Catch ex As Exception
        Finally
            populateActionListView()
        End Try
    End Sub

    Private Sub ActionsListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ActionsListView.SelectedIndexChanged

    End Sub

    Private Sub ActionsListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ActionsListView.KeyDown
        ' Only the Delete key acts; other keys pass through untouched.
        If e.KeyCode = Keys.Delete Then
            deleteSelectedActions()
        End If
    End Sub


    Private Sub GoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoButton.Click
        Try
            ' The folder is named from the description box and is persisted only after every
            ' action has run. If an action throws, results already persisted stay saved, the
            ' folder is not saved, and the form stays open.
            Dim folder As RepositoryFolder = New RepositoryFolder(DescriptionTextBox.Text, _rep)
            Dim context As ProfileWizardActionExecutionContext = New ProfileWizardActionExecutionContext

            ' Every action receives this context, so anything an action appends to rtf ends up in
            ' the report that ShowResult displays.
            Dim rtf As StringBuilder = context.rtf

            rtf.Append("{\rtf1\ansi\ansicpg1252\deff0\deflang1033\deflangfe1033{\fonttbl{\f0\fswiss\fcharset0 Arial;}}")
            rtf.Append("{\*\generator Sample Reporting 1.1;}")
            rtf.Append("\viewkind2\uc1\pard")

            ' Five clones of the first column, each cut to a coarser level; their text supplies
            ' the heading lines. An empty level is skipped. Object is printed before Schema.
            Dim col As AnsiMetaDataObject = _columns(0).CloneAndTruncate(AnsiMetaDataObject.Level.Column)
            Dim obj As AnsiMetaDataObject = _columns(0).CloneAndTruncate(AnsiMetaDataObject.Level.Object)
            Dim sch As AnsiMetaDataObject = _columns(0).CloneAndTruncate(AnsiMetaDataObject.Level.Schema)
            Dim cat As AnsiMetaDataObject = _columns(0).CloneAndTruncate(AnsiMetaDataObject.Level.Catalog)
            Dim clu As AnsiMetaDataObject = _columns(0).CloneAndTruncate(AnsiMetaDataObject.Level.Cluster)

            rtf.Append("\b\f0\fs32 Profile summary: " + col.ToString + "\b0\par ")
            If clu.ToString <> "" Then
                rtf.Append("\fs18 Cluster : " + clu.ToString + "\par ")
            End If
            If cat.ToString <> "" Then
                rtf.Append("\fs18 Catalog : " + cat.ToString + "\par ")
            End If
            If obj.ToString <> "" Then
                rtf.Append("\fs18 Object : " + obj.ToString + "\par ")
            End If
            If sch.ToString <> "" Then
                rtf.Append("\fs18 Schema : " + sch.ToString + "\par ")
            End If
            ' Now.ToString formats the timestamp with the current culture.
            rtf.Append("\fs18 Generated: " + Now.ToString + "\par \par ")

            ' ArrayList.Sort orders the elements by their own IComparable implementation, so
            ' actions run in sorted order, not click order. It throws if an element cannot be
            ' compared.
            _actions.Sort()
            For Each action As ProfileWizardAction In _actions
                Dim ro As RepositoryObject = action.Execute(context)
                ' Execute may return Nothing. Only non-null results are persisted and then added
                ' to the folder through a handle.
                If ro IsNot Nothing Then
                    ro.Persist()
                    Dim rh As RepositoryObjectHandle = New RepositoryObjectHandle(ro)
                    folder.Items.Add(rh)
                End If
            Next

            ' The folder is saved before the editor opens. The wizard closes only after the editor
            ' has opened and ShowResult has run.
            folder.Persist()
            EditorFormFactory.OpenDefaultEditor(folder)
            ShowResult(rtf)

            Me.Close()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing here discards the queued actions without running any of them.
    ''' </summary>
    Private Sub FormCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub

    Private Sub ShowResult(ByVal rtf As StringBuilder)
        Try
            ' Errors while building or showing the report window are swallowed, so GoButton_Click
            ' still goes on to close the wizard.
            Dim au As AnnotationsUserControl = New AnnotationsUserControl(rtf.ToString)
            Dim ufh As UserControlHostForm = New UserControlHostForm("Wizard results", au)
            ' SaveRequest is wired to the control's own handler, so the report window's save
            ' request is handled by the control itself.
            AddHandler au.SaveRequest, New AnnotationsUserControl.SaveRequestEventHandler(AddressOf au.FileSaveRequestHandler)
            ' The report opens under the same MDI parent as the wizard. If the wizard has no MDI
            ' parent, the report opens as a top-level form.
            ufh.MdiParent = Me.MdiParent
            ufh.Show()
        Catch ex As Exception
        End Try
    End Sub
End Class
