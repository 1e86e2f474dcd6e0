''' <summary>
''' Bundles a DataTable with a DataRowSelection of chosen rows; both fields stay public and
''' writable.
''' </summary>
Public Class RowSelection
    Public DataSource As DataTable
    Public SelectedRows As DataRowSelection

    Public Sub New(dataSource As DataTable, selectedRows As DataRowSelection)
        Me.DataSource = dataSource
        Me.SelectedRows = selectedRows
    End Sub
End Class
