''' <summary>
''' A "Table Snapshot": every row of one table, kept for segmentation.
''' </summary>
Public Class DataSourceSnapshotCommand
    Inherits DataSourceCommandBase

    Public Table As AnsiMetaDataObject

    Sub New()
    End Sub

    Sub New(ByVal ds As DataSource, ByVal table As AnsiMetaDataObject)
        MyBase.New(ds)
        ' Stores the CloneAndTruncate result at Column level, not the table object that was passed
        ' in.
        Me.Table = table.CloneAndTruncate(AnsiMetaDataObject.Level.Column)
    End Sub

    Public Overloads Function DefaultDescription() As String
        ' Table must be set; after the parameterless constructor it is Nothing and this call
        ' throws.
        Return Table.ToString & " Snapshot"
    End Function

    Public Overrides Sub Execute()
        Dim sss As New SelectSqlStatement(DataSource)
        sss.From.Add(New SqlMetaDataExpression(Table))
        ' The dialect supplies the all-columns clause in the source's own syntax.
        sss.SelectClause.Add(New SqlTextExpression(sss.Dialect.AllColumnsClause))
        ' The base Execute clears the old result, times the run and keeps any failure in
        ' ErrorText.
        Execute(sss)
    End Sub

    Protected Overrides ReadOnly Property MapDataSources() As List(Of DataSourceMapSource)
        Get
            Dim l As List(Of DataSourceMapSource) = MyBase.MapDataSources
            ' l(0) is the entry the base adds for DataSource; the table is attached to it.
            l(0).Objects.Add(Table)
            Return l
        End Get
    End Property
End Class
