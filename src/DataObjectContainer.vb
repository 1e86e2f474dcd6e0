''' <summary>
''' Wraps any object in a serializable holder so it can travel through the clipboard or
''' drag-and-drop under a format named after this class's full type name. Readers get the holder
''' back, then test the wrapped object's runtime type before casting.
''' </summary>
<Serializable()> Public Class DataObjectContainer
    Public DataObject As Object


    Public Sub New(ByVal o As Object)
        MyBase.New()
        DataObject = o
    End Sub

    Public Sub New(ByVal o As Object, ByVal ido As DataObject)
        DataObject = o
        ' Registers this holder on the given data object under the class-name format, with
        ' auto-conversion turned off.
        ido.SetData(DataObjectContainer.DataFormat.Name, False, Me)
    End Sub

    Public Shared ReadOnly Property DataFormat() As DataFormats.Format
        Get
            Return DataFormats.GetFormat(GetType(DataObjectContainer).FullName)
        End Get
    End Property

    Public Function IsClassOrSubClass(ByVal t As Type) As Boolean
        ' Accepts an exact type match or any derived class; a DataObject of Nothing throws on
        ' GetType.
        Return (DataObject.GetType Is t OrElse _
                DataObject.GetType.IsSubclassOf(t))
    End Function


    Public Sub DoDragDrop(ByVal sender As Control, ByVal allowedEffects As DragDropEffects)
        sender.DoDragDrop(Me, allowedEffects)

    End Sub


End Class
