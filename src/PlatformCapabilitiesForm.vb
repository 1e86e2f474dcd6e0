Public Class PlatformCapabilitiesForm
    Public Sub New()


        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    Private Sub PlatformCapabilitiesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RestrictionsGrid.DataSource = _platform.DriverRestrictions
        DataGridHelper.SetupDefaultGrid(RestrictionsGrid)
    End Sub

    ''' <summary>
    ''' A field initializer, so this snapshot is taken when the form is constructed. Edits go to the
    ''' copy, and Cancel simply drops it.
    ''' </summary>
    Private _platform As PlatformManagerDataSet = CType(PlatformDriverManager.PlatformCapabilities.Copy(), PlatformManagerDataSet)

    Private Sub FormOKButton_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles FormOKButton.Click
        ' Changes are committed on the copy before it replaces the shared platform settings; a
        ' row still being added in the grid is ended first, or it would be dropped.
        Me.BindingContext(_platform.DriverRestrictions).EndCurrentEdit()
        _platform.AcceptChanges()
        PlatformDriverManager.PlatformCapabilities = _platform
        Me.Close()
    End Sub

    Private Sub FormCancelButton_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles FormCancelButton.Click
        Me.Close()
    End Sub
End Class
