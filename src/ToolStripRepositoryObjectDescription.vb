''' <summary>
''' Puts a RepositoryObjectDescUserControl (name box, drag handle and History/Properties menu) on a
''' tool strip. It stretches over the strip's free width once it is handed to
''' ToolStripHelper.ManageExpandingToolStripItem.
''' </summary>
Public Class ToolStripRepositoryObjectDescription
    Inherits ToolStripControlHost
    Implements IToolStripSpringyItem

    Public Event DescriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs)

    Public Sub New()
        MyBase.New(New RepositoryObjectDescUserControl)
        AddHandler DescriptionControl.DescriptionChanged, AddressOf DescriptionControl_DescriptionChanged
    End Sub

    Private ReadOnly Property DescriptionControl() As RepositoryObjectDescUserControl
        Get
            Return CType(Control, RepositoryObjectDescUserControl)
        End Get
    End Property

    ''' <summary>
    ''' The object whose name is shown and edited. Nothing shows "&lt;New&gt;".
    ''' </summary>
    Public Property [Object]() As RepositoryObject
        Get
            Return DescriptionControl.Object
        End Get
        Set(ByVal Value As RepositoryObject)
            DescriptionControl.Object = Value
        End Set
    End Property

    ''' <summary>
    ''' The name as it stands in the box, including an edit the user has not yet committed by
    ''' leaving the box.
    ''' </summary>
    Public Property Description() As String
        Get
            Return DescriptionControl.DescTextBox.Text
        End Get
        Set(ByVal Value As String)
            DescriptionControl.DescTextBox.Text = Value
        End Set
    End Property

    Private Sub DescriptionControl_DescriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs)
        RaiseEvent DescriptionChanged(Me, e)
    End Sub

#Region " IToolStripSpringyItem "

    Public ReadOnly Property Item() As ToolStripItem Implements IToolStripSpringyItem.Item
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The narrowest the item gets: the hosted control's minimum width.
    ''' </summary>
    Public ReadOnly Property SpringDefaultSize() As Size Implements IToolStripSpringyItem.DefaultSize
        Get
            Return New Size(DescriptionControl.MinimumSize.Width, Me.Height)
        End Get
    End Property

#End Region

End Class
