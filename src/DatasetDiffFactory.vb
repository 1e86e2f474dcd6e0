''' <summary>
''' Fills a DatasetComparison with column comparisons by pairing each left result column with the
''' right column of the same name. The first overload loads both sources from the repository and
''' passes them to the second. The obsolete third overload works directly on two column collections
''' and clears existing comparisons first, whereas the other two only append. Every exception is
''' swallowed, which keeps whatever comparisons were added before the failure.
''' </summary>
Public Class DatasetDiffFactory

    Public Shared Sub CreateMappings(ByVal diff As DatasetComparison)
        Try
            Dim a As RepositoryObject = diff.Repository.GetObject(diff.SourceLeft)
            Dim b As RepositoryObject = diff.Repository.GetObject(diff.SourceRight)
            CreateMappings(diff, a, b)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub CreateMappings(ByVal diff As DatasetComparison, _
                                     ByVal obja As RepositoryObject, _
                                     ByVal objb As RepositoryObject)
        Try
            Dim dcc1 As DataColumnCollection = CType(obja, IRepositoryObjectResult).Result.Columns
            Dim dcc2 As DataColumnCollection = CType(objb, IRepositoryObjectResult).Result.Columns

            Dim last As Integer = dcc1.Count - 1
            Static dast As Type = GetType(DataSourceAggregate)
            ' When both sources are DataSourceAggregate, the last left column is skipped: with 5
            ' left columns, only indices 0 to 3 are paired.
            If obja.GetType Is dast AndAlso objb.GetType Is dast Then
                last -= 1
            End If

            For i As Int32 = 0 To last
                Dim c1 As DataColumn = dcc1.Item(i)
                ' The name indexer yields Nothing for a column the right side lacks, so unmatched
                ' left columns are simply left out.
                Dim c2 As System.Data.DataColumn = dcc2(c1.ColumnName)
                If c2 IsNot Nothing Then
                    diff.Comparisons.Add(New DataRowComparison(c1.ColumnName, c2.ColumnName))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    <Obsolete("Just really don't use this any more. It wastes time writing to the repository")> _
    Public Shared Sub CreateMappings(ByVal diff As DatasetComparison, _
                                     ByVal dcc1 As DataColumnCollection, _
                                     ByVal dcc2 As DataColumnCollection)
        Try
            diff.Comparisons.Clear()
            For Each c1 As DataColumn In dcc1
                Dim c2 As System.Data.DataColumn = dcc2(c1.ColumnName)
                If c2 IsNot Nothing Then
                    diff.Comparisons.Add(New DataRowComparison(c1.ColumnName, c2.ColumnName))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
