''' <summary>
''' A resizable display form which shows the properties of a RepositoryObject in a PropertyGrid.
''' </summary>
Partial Public Class SimplePropertiesForm

    Private _objectTitle As String
    Private _displayObj As Object
    Private _displayObjs As Object()

    ''' <summary>
    ''' A resizable display form which shows the properties of a RepositoryObject in a PropertyGrid.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' A resizable display form which shows the properties of a RepositoryObject in a PropertyGrid.
    ''' </summary>
    Public Sub New(ByVal displayObj As Object, ByVal objectTitle As String)
        Me.New()
        Me._objectTitle = objectTitle
        _displayObj = displayObj
    End Sub

    ''' <summary>
    ''' A resizable display form which shows the properties of a RepositoryObject in a PropertyGrid.
    ''' </summary>
    Public Sub New(ByVal displayObjs As Object(), ByVal objectTitle As String)
        Me.New()
        Me._objectTitle = objectTitle
        _displayObjs = displayObjs
    End Sub

    Private Sub SimplePropertiesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during load is caught, so the form still opens.
        Try


            ' The designer sets Text to "Properties", so a title "Job1" gives "Job1 Properties".
            Me.Text = _objectTitle & " " & Me.Text
            If _displayObj IsNot Nothing Then
                Me.PropertyGrid.SelectedObject = _displayObj
            End If

            ' Runs after the single-object assignment, so if both were set this selection replaces
            ' it.
            If _displayObjs IsNot Nothing Then
                Me.PropertyGrid.SelectedObjects = _displayObjs
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
