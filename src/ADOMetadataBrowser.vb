' A form for picking one of a data source's supported drivers and browsing the ADO.NET schema
' collections that driver's connection reports. On load, the driver combo is filled and its first
' entry selected, which sets the caption and runs PopulateMetaData. That lists collection names
' from GetSchema() into the list box, and choosing a name shows that collection's table in the
' grid. Each schema read opens its own connection through the access factory and closes it, and
' _getSchema keeps the last table read. Failures are caught and leave controls empty rather than
' raising.
Imports System.Data.Common

Public Class ADOMetadataBrowser

    Private _ds As DataSource
    Private _getSchema As DataTable
    Public Sub New(ByVal ds As DataSource)
        MyBase.New()
        InitializeComponent()
        _ds = ds
    End Sub

    Private Sub ADOMetadataBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim s As String
            For Each s In _ds.SupportedDrivers
                DriverTypeComboBox.Items.Add(s)
            Next
            ' Selecting an item raises SelectedIndexChanged, which loads the metadata; with no
            ' drivers, Items(0) throws and is caught, so the list stays empty.
            DriverTypeComboBox.SelectedItem = DriverTypeComboBox.Items(0)

        Catch ex As Exception

        End Try
    End Sub

    Private Function DataSourceDriverType() As String
        Return CStr(DriverTypeComboBox.SelectedItem)
    End Function
    Private Function NewConnection() As DbConnection

        Dim dbConn As DbConnection

        Try
            ' On any failure this returns Nothing, so the caller's Open call throws into that
            ' caller's own Catch.
            dbConn = CType(_ds.AccessFactory(DataSourceDriverType).Connection(), DbConnection)
        Catch ex As Exception
            dbConn = Nothing
        End Try
        Return dbConn
    End Function

    Private Sub DriverTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriverTypeComboBox.SelectedIndexChanged
        Try
            Text = CStr(DriverTypeComboBox.SelectedItem) & " (" & _ds.Description & ")"
            Text = _ds.Description & " ADO Meta Data via " & CStr(DriverTypeComboBox.SelectedItem)
            PopulateMetaData()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PopulateMetaData()
        Try
            Grid.DataSource = Nothing
            ' The current selection is remembered so the same collection is reselected after the
            ' reload, if it still exists; reselecting refreshes the grid through the list box
            ' handler.
            Dim t As Object = MetaDataListBox.SelectedItem
            MetaDataListBox.Items.Clear()
            GetSchema()
            ' The first column of the default GetSchema() table is the collection name; if the
            ' read failed, _getSchema is Nothing and this line throws into the Catch.
            For Each dr As DataRow In _getSchema.Rows
                MetaDataListBox.Items.Add(CStr(dr.Item(0)))
            Next
            If t IsNot Nothing Then
                MetaDataListBox.SelectedItem = t
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Function GetSchema() As DataTable
        Dim schemaTable As DataTable
        Dim dbConn As DbConnection = Nothing
        Try
            dbConn = NewConnection()
            dbConn.Open()
            _getSchema = dbConn.GetSchema()
            dbConn.Close()
            schemaTable = _getSchema
        Catch ex As Exception
            ' Unlike the overload taking a collection name, a failure here also clears _getSchema.
            _getSchema = Nothing
            schemaTable = Nothing
        Finally
            Try
                ' dbConn is Nothing when NewConnection failed, so this inner Try absorbs that case
                ' as well as the second close.
                dbConn.Close()
            Catch ex As Exception

            End Try
        End Try
        Return schemaTable
    End Function
    Private Function GetSchema(ByVal collection As String) As DataTable
        Dim schemaTable As DataTable
        Dim dbConn As DbConnection = Nothing
        Try
            dbConn = NewConnection()
            dbConn.Open()
            _getSchema = dbConn.GetSchema(collection)
            dbConn.Close()
            schemaTable = _getSchema
        Catch ex As Exception
            schemaTable = Nothing
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception

            End Try
        End Try
        Return schemaTable
    End Function

    Private Sub MetaDataListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetaDataListBox.SelectedIndexChanged
        Try
            ' A failed read returns Nothing, which clears the grid.
            Grid.DataSource = GetSchema(CType(MetaDataListBox.SelectedItem, String))
        Catch ex As Exception

        End Try
    End Sub

End Class
