' Shows a repository's cache statistics in a property grid and lets the user refresh them, flush
' the object cache after a confirmation, or force a garbage collection. Each of these actions ends
' by calling populateForm, which reloads the grid from the repository.
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic

Partial Public Class RepositoryCachePropetiesForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private _rep As Repository

    ''' <summary>
    ''' Every button works through _rep. After the parameterless constructor _rep is Nothing,
    ''' and the calls fail inside the catches.
    ''' </summary>
    Public Sub New(ByVal rep As Repository)

        Me.New()

        _rep = rep

    End Sub

    Private Sub RepositoryCachePropetiesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        populateForm()

    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        populateForm()
    End Sub

    Private Sub populateForm()
        ' Any failure is ignored, so the grid keeps showing whatever object it held before.
        Try
            CachePropertyGrid.SelectedObject = _rep.CacheStatistics()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub FlushCacheButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlushCacheButton.Click
        Try

            ' Only a Yes answer clears the cache; errors from clearing or refreshing are shown to
            ' the user rather than swallowed.
            If MsgBox("Are you sure you want to flush the Object Cache?", MsgBoxStyle.YesNo, "Flush Cache?") = MsgBoxResult.Yes Then
                _rep.ClearCache()
                populateForm()
            End If

        Catch ex As Exception
            MsgBox("The Object Cache could not be flushed: " & ex.Message, MsgBoxStyle.Exclamation, "Flush Cache")
        End Try
    End Sub

    Private Sub FormCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCloseButton.Click
        Me.Close()
    End Sub

    Private Sub GCButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GCButton.Click
        Try
            ' Refreshing right after the collection shows the statistics as they stand once the
            ' collection has run; any error is ignored.
            GC.Collect()
            populateForm()
        Catch ex As Exception

        End Try
    End Sub
End Class
