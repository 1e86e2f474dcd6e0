Public Class CommonTasksControl

    ''' <summary>
    ''' Pops up the new connection data source form/wizard.
    ''' </summary>
    ''' <param name="sender">The clicked link label.</param>
    ''' <param name="e">Link click event arguments.</param>
    Private Sub NewConnectionLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NewConnectionLinkLabel.LinkClicked
        ' This opens a modal dialog, so the click handler blocks until that dialog closes.
        newConnection()
    End Sub

    Private Sub newConnection()
        ' Any failure creating or showing the dialog is swallowed, so the panel stays unchanged.
        Try
            Using dsf As New DataSourceTemplateForm(Nothing)
                If dsf.ShowDialog = Windows.Forms.DialogResult.OK Then
                End If
            End Using

        Catch ex As Exception
        End Try
    End Sub

    Private Sub NewFolderLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NewFolderLinkLabel.LinkClicked

    End Sub

    Private Sub CommonTasksControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
