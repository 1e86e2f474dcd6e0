''' <summary>
''' Shows one repository object's description in an editable text box and acts on it through the
''' label beside it. A left press on the label starts a copy drag carrying a one-handle collection,
''' and a right press opens a menu for the object's history and properties forms. Leaving the text
''' box commits the trimmed text as the new description, renames the object in its repository when
''' it has been saved, and raises DescriptionChanged. Dragging and repository renaming happen only
''' for objects not in the Added state.
''' </summary>
Public Class RepositoryObjectDescUserControl


    Private Sub RepositoryObjectDescUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim c As Control

        For Each c In Controls
            ' Integer division centres each child vertically in the control's height, for example
            ' a 20-pixel box in a 30-pixel control gets Top 5.
            c.Top = (Height - c.Height) \ 2
        Next
    End Sub

    Private _ro As RepositoryObject

    Property [Object]() As RepositoryObject
        Get
            Return _ro
        End Get
        Set(ByVal Value As RepositoryObject)
            _ro = Value
            If Value Is Nothing Then
                ' A Nothing object is shown as the placeholder text <New>.
                DescTextBox.Text = "<New>"
            Else
                DescTextBox.Text = Value.Description
            End If
        End Set
    End Property

    Private _hand As RepositoryObjectHandle

    Private ReadOnly Property ObjectHandle() As RepositoryObjectHandle
        Get
            If AllowDragAndRename Then
                ' A fresh handle is built on each read, so callers never share one instance; it is
                ' Nothing for unsaved or missing objects.
                Return New RepositoryObjectHandle(_ro)
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property AllowDragAndRename() As Boolean
        Get
            ' Objects still in the Added state have not been saved, so there is nothing in the
            ' repository to drag or rename.
            Return _ro IsNot Nothing AndAlso _ro.ObjectState <> PersistanceStatus.Added
        End Get
    End Property

    Private _mnu As ContextMenu

    Private Sub DescLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DescLabel.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If AllowDragAndRename Then
                    ' The handle is cloned before dragging so drop targets get a copy not tied to
                    ' this control.
                    Dim hand As RepositoryObjectHandle = CType(ObjectHandle.Clone, RepositoryObjectHandle)
                    DoDragDrop(New RepositoryObjectHandleCollection(hand), DragDropEffects.Copy)
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' The previous menu is disposed before a new one replaces it, so at most one menu
                ' is kept alive.
                If _mnu IsNot Nothing Then _mnu.Dispose()
                _mnu = generateObjectContextMenu()
                _mnu.Show(DescLabel, New Point(e.X, e.Y))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function generateObjectContextMenu() As ContextMenu
        Dim r As New ContextMenu
        Dim mnu As MenuItem

        mnu = r.MenuItems.Add("Show &History...", AddressOf ShowKinFormMenuItemClick)
        mnu = r.MenuItems.Add("&Properties...", AddressOf ShowPropertiesFormMenuItemClick)

        Return r
    End Function

    Private Sub ShowKinFormMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            MainFormFactoryClass.ShowKinForm([Object].Repository, ObjectHandle)
        Catch ex As Exception
            ' Menu failures are logged instead of surfacing to the user.
            TraceLog.Log(ex)

        End Try
    End Sub

    Private Sub ShowPropertiesFormMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            MainFormFactoryClass.ShowKinFormPropertiesForm([Object].Repository, ObjectHandle)
        Catch ex As Exception
            TraceLog.Log(ex)

        End Try
    End Sub

    Event DescriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs)

    Private Sub DescTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescTextBox.Leave
        Dim val As String
        Dim oldDesc As String = Nothing

        Try
            val = DescTextBox.Text.Trim()

            ' Blank text, no object, or an unchanged description ends the edit without any change
            ' or event.
            If val = "" OrElse _ro Is Nothing OrElse val = _ro.Description Then
                Exit Sub
            End If

            oldDesc = _ro.Description
            ' The in-memory description changes first; unsaved objects only get this local change,
            ' saved ones are also renamed in their repository.
            _ro.Description = val

            If AllowDragAndRename Then
                _ro.Repository.RenameRepositoryObject(_ro.Identifier, val)
            End If
            ' Cleared after the rename succeeds, so an exception thrown by a DescriptionChanged
            ' handler is logged without rolling the description back.
            oldDesc = Nothing

            RaiseEvent DescriptionChanged(Me, New RepositoryObjectDescriptionChangeEventArgs(_ro))
        Catch ex As Exception
            TraceLog.Log(ex)
            ' On a failed rename the old description is restored, and the text box is resynced to
            ' whatever the object now holds.
            If oldDesc IsNot Nothing Then _ro.Description = oldDesc
            DescTextBox.Text = _ro.Description
        End Try

    End Sub

End Class

''' <summary>
''' Passed with DescriptionChanged and carries the object whose description was changed.
''' </summary>
Public Class RepositoryObjectDescriptionChangeEventArgs
    Public [Object] As RepositoryObject

    Sub New(ByVal ro As RepositoryObject)
        [Object] = ro
    End Sub

End Class
