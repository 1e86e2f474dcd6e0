''' <summary>
''' Lists the handles selected for export together with every object they refer to, directly or
''' through other references, in a folder view, then exports the selected handles from the source
''' repository into the destination when the user clicks Export. The load handler reads both
''' repositories and the handle set, so they must be supplied through the three-argument constructor
''' before the form is shown.
''' </summary>
Public Class RepositoryObjectExportForm

    Private _rep As Replay.Repository
    Private _destRep As Replay.Repository
    Private _hands As Replay.RepositoryObjectHandleCollection

    ''' <summary>
    ''' The labels' designer texts, saved on load so the repository descriptions are added to them
    ''' and do not replace them.
    ''' </summary>
    Private _fromText As String
    Private _toText As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal rep As Repository, ByVal destination As Repository, _
        ByVal hands As RepositoryObjectHandleCollection)
        Me.New()

        _rep = rep
        _destRep = destination
        _hands = hands
    End Sub

    Private Sub RepositoryObjectExportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _fromText = FromRepLabel.Text
        _toText = ToRepLabel.Text

        populateForm()

    End Sub

    Private Sub populateForm()
        populateFromToLabels()
        populateExportList()
    End Sub


    Private Sub populateFromToLabels()
        Dim repName As String
        Dim toName As String

        repName = _rep.Description + "..."
        ' The "to" label starts with "..." so that it reads on from the "from" label, which ends
        ' in "...".
        toName = "..." + _toText + _destRep.Description

        FromRepLabel.Text = _fromText + repName
        ToRepLabel.Text = toName
    End Sub

    Private Sub populateExportList()

        Try
            Dim root As New RepositoryFolder(_hands)

            recurseReferences(root, root.Items)

            FolderControl.Folder = root
            FolderControl.Refresh()
        Catch ex As Exception
            ' If building the list fails, the error is only logged and the folder view is not set.
            TraceLog.Log(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Each pass asks the source repository for the objects that the current handles refer to and
    ''' merges them into the root folder. It then recurses on the handles returned by Merge, and it
    ''' stops when a pass returns no handles.
    ''' </summary>
    Private Sub recurseReferences(ByVal merge As RepositoryFolder, ByVal hands As RepositoryObjectHandleCollection)
        Try
            If hands.Count = 0 Then
                Exit Sub
            End If

            Dim folder As RepositoryFolder = _rep.CreateFolderForReferedObjects(hands)
            Dim newRefs As Replay.RepositoryObjectHandleCollection = merge.Merge(folder)

            recurseReferences(merge, newRefs)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        Dim dt As DateTime
        Try
            ' The start time, used to show the elapsed seconds, rounded to two decimals, in the
            ' completion message.
            dt = Now
            _rep.Export(_hands, _destRep)
            'May need partial rollback functionality, right now it is complete rollback
            MsgBox("Export completed (" & Math.Round(Now.Subtract(dt).TotalSeconds, 2) & " sec)", MsgBoxStyle.Information, "Export Complete")
            Me.Close()

        Catch exc As Exception
            MsgBox("Export failed, operation transaction aborted:" + vbCrLf + exc.Message, MsgBoxStyle.Critical, "Unable to export")
            TraceLog.Log(exc)
        Finally
            ' Releases the destination's data source whether the export succeeded or failed.
            _destRep.ReleaseDataSource()
        End Try

    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub
End Class
