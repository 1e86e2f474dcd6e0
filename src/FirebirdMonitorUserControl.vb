' Shows live statistics of a Firebird database in a property grid, read over one connection that
' the control keeps open. The connection is opened from the constructor's string when the control
' loads, can be replaced from the text box, and is closed when the parent form closes. Refreshes
' run on each timer tick or on the button, and each one reads a fresh set of figures from the
' current connection.
Imports FirebirdSql.Data.FirebirdClient

Public Class FirebirdMonitorUserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private _cs As String
    Private _con As FbConnection
    Private _status As FbDatabaseInfo

    Sub New(ByVal cs As String)
        Me.New()
        _cs = cs
    End Sub

    Private Sub FirebirdMonitorUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConnectionStringTextBox.Text = _cs
        ' ParentForm is read at load time, when the control is hosted, so the connection gets
        ' closed together with the form that holds the control.
        AddHandler Me.ParentForm.Closing, AddressOf FormClosing

        changeConnection(_cs)
        ' The timer starts only after the first connection attempt, so every tick refreshes from
        ' whatever connection that attempt left.
        SecondTimer.Enabled = True
    End Sub

    Private Sub changeConnection(ByVal cs As String)
        Try
            ' The string is stored even when opening fails, so _cs always holds the last string
            ' tried.
            _cs = cs
            If _con IsNot Nothing Then _con.Close()
            _con = New FbConnection(cs)
            _con.Open()
        Catch ex As Exception
            ' On failure the connection is disposed and set to Nothing, so later refreshes have no
            ' connection to read.
            If _con IsNot Nothing Then _con.Dispose()
            _con = Nothing
            MessageBox.Show(ex.Message, "Connection failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub updateStatus()
        ' The empty Catch means a failed refresh leaves the grid showing the last object it was
        ' given.
        Try
            ' A new info object is built on each refresh; its figures come from methods, so the
            ' property grid is shown them gathered as properties.
            _status = New FbDatabaseInfo(_con)
            ' OdsVersion joins the major and minor numbers, so 11 and 2 give "11.2".
            Me.PropertyGrid.SelectedObject = New With {.ServerVersion = _status.GetServerVersion,
                .OdsVersion = _status.GetOdsVersion & "." & _status.GetOdsMinorVersion, .PageSize = _status.GetPageSize,
                .Pages = _status.GetDatabaseSizeInPages, .ActiveUsers = String.Join(", ", _status.GetActiveUsers),
                .Fetches = _status.GetFetches, .Reads = _status.GetReads, .Writes = _status.GetWrites,
                .Marks = _status.GetMarks, .CurrentMemory = _status.GetCurrentMemory, .Connection = _con}
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' The timer is stopped first so that no further tick reads from the connection being
            ' closed.
            SecondTimer.Enabled = False
            If _con IsNot Nothing Then _con.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChangeConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConnectionButton.Click
        changeConnection(Me.ConnectionStringTextBox.Text)
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        updateStatus()
    End Sub

    Private Sub SecondTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondTimer.Tick
        updateStatus()
    End Sub

End Class
