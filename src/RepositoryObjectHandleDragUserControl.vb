''' <summary>
''' Holds one repository object handle and lets the user drag a copy of it from the label as a
''' one-handle collection. Assigning a handle turns dragging on, and assigning Nothing turns it off.
''' SetObject gives unsaved objects in the Added state no handle, so they cannot be dragged.
''' </summary>
Public Class RepositoryObjectHandleDragUserControl

    Private _hand As RepositoryObjectHandle

    Property ObjectHandle() As RepositoryObjectHandle
        Get
            Return _hand
        End Get
        Set(ByVal Value As RepositoryObjectHandle)
            _hand = Value
            ' Keeps AllowDrag in step with the handle: dragging is enabled exactly when a handle
            ' is present.
            AllowDrag = Not (Value Is Nothing)
        End Set
    End Property

    Sub SetObject(ByVal ro As RepositoryObject)
        If ro Is Nothing Then
            ObjectHandle = Nothing

        Else
            ' Objects not yet saved get no handle, which also disables dragging through the
            ' ObjectHandle setter.
            ObjectHandle = If(ro.ObjectState = PersistanceStatus.Added, Nothing, New RepositoryObjectHandle(ro))
        End If
    End Sub

    Private _allowDrag As Boolean

    Property AllowDrag() As Boolean
        Get
            Return _allowDrag
        End Get
        Set(ByVal Value As Boolean)
            _allowDrag = Value
        End Set
    End Property


    Private Sub RepositoryObjectHandleDragUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub DescLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DescLabel.MouseDown
        Try

            If AllowDrag Then
                ' A clone is dragged so the drop target cannot alter this control's stored handle.
                Dim hand As RepositoryObjectHandle = CType(ObjectHandle.Clone, RepositoryObjectHandle)
                DoDragDrop(New RepositoryObjectHandleCollection(hand), DragDropEffects.Copy)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
