' Lets a user query the OLE DB schema of one data source and view the result in a grid. On load
' the form checks that the source has an OLE connection string, then fills a list with every
' schema kind that OleDbSchemaGuid exposes. Pressing Execute, or double-clicking a kind, opens a
' fresh connection, fetches that schema table and closes the connection again.
Option Strict On
Option Explicit On 

Imports System.Data.OleDb
Imports System.Reflection

Public Class OleExplorer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private _ds As DataSource

    Sub New(ByVal ds As DataSource)
        Me.New()
        _ds = ds
    End Sub

    Private Sub OleExplorer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A missing data source or a blank OLE connection string closes the form before the
            ' list is filled.
            If _ds Is Nothing OrElse _ds.ConnectionString(DataSource.DriverTypeOle) = "" Then
                MsgBox("An OLE connection cannot be made to this data source", MsgBoxStyle.Critical, "Unable to retrieve data source meta data")
                Me.Close()
                Return
            End If

            populateListBox()

            Me.Text = Me.Text & " (" & _ds.Description & ")"
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Unable to retrieve data source meta data")
        End Try
    End Sub

    Private _guidsList As New ArrayList

    Private Sub populateListBox()
        Me._guidsList = New ArrayList

        Dim IBMPropertySet As Type = GetType(System.Data.OleDb.OleDbSchemaGuid)
        Dim fields As FieldInfo() = IBMPropertySet.GetFields()
        Dim item As FieldInfo
        For Each item In fields
            ' Only static Guid fields are taken, one for each schema kind.
            If (item.IsStatic = True AndAlso item.FieldType Is GetType(Guid)) Then
                Me.SchemaRequestTypeListBox.Items.Add(item.Name)
                ' The list box items and _guidsList are filled in the same order, so a list index
                ' picks the matching Guid in getData.
                Me._guidsList.Add(item.GetValue(Nothing))
            End If
        Next
    End Sub

    Private Sub getData()
        Dim con As OleDbConnection = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            con = New OleDbConnection(_ds.ConnectionString(DataSource.DriverTypeOle))
            con.Open()

            Dim dt As DataTable

            ' No restrictions are passed, so the whole schema table comes back. With nothing
            ' selected the index is -1, and the lookup fails into the Catch.
            dt = con.GetOleDbSchemaTable(CType(_guidsList(Me.SchemaRequestTypeListBox.SelectedIndex), Global.System.Guid), Nothing)
            ResultsDataGrid.DataSource = dt
            Me.MessagesTextBox.Text = Nothing
        Catch ex As Exception
            ' On failure the grid is cleared and the message is shown beside it, so no earlier
            ' results are left on screen.
            Me.ResultsDataGrid.DataSource = Nothing
            Me.MessagesTextBox.Text = ex.Message

            TraceLog.Log(ex)
        Finally
            ' The connection is closed in Finally, so none stays open between requests.
            If con IsNot Nothing Then
                con.Close()
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExecuteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteButton.Click
        getData()
    End Sub

    Private Sub SchemaRequestTypeListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchemaRequestTypeListBox.DoubleClick
        getData()
    End Sub

End Class
