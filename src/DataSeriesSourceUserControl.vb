Public Class DataSeriesSourceUserControl

    Private _hand As RepositoryObjectHandle
    Private _dsc As DatasetChartRepositoryObject

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Chains to New() first. dsc supplies the repository that the source button needs.
    ''' </summary>
    Public Sub New(ByVal dsc As DatasetChartRepositoryObject, ByVal hand As RepositoryObjectHandle)
        Me.New()
        _dsc = dsc
        _hand = hand
    End Sub

    Public Property DataSource() As RepositoryObjectHandle
        Get
            Return _hand
        End Get
        Set(ByVal value As RepositoryObjectHandle)
            _hand = value
        End Set
    End Property

    ''' <summary>
    ''' If _hand is Nothing, Refresh throws. The exception is logged so the control still loads.
    ''' </summary>
    Private Sub DataSeriesSourceUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Refresh()
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting DataSource does not call this, so call Refresh to show the new description.
    ''' </summary>
    Public Overrides Sub Refresh()
        Me.ObjectDescriptionToolStripSpringTextBox.Text = _hand.Description
        Me.ObjectDescriptionToolStripSpringTextBox.ReadOnly = True

        MyBase.Refresh()

    End Sub

    Private Sub SourceObjectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceObjectToolStripButton.Click
        Try
            ' _dsc is only set by the two-argument constructor. Without it this call fails and the
            ' failure is logged.
            EditorFormFactory.OpenDefaultEditor(_dsc.Repository, _hand)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub


    Public Event ShowHighlightedRows(ByVal sender As DataSeriesUserControl, ByVal series As DataSeries)
    Private Sub BubbleShowHighlightedRows(ByVal sender As DataSeriesUserControl, ByVal series As DataSeries)
        RaiseEvent ShowHighlightedRows(sender, series)
    End Sub

    Public Event AddSeries(ByVal sender As Object)

    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click
        'NOTE: the sender here is always the DataSeriesSourceusercontol.
        'we know this already, so it is a waste of code to send it
        Try
            ' Exceptions thrown by AddSeries handlers stop here and are logged.
            RaiseEvent AddSeries(Me)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

End Class
