' Orders list view rows by the text of one column, trying dates first, then numbers, then plain
' text. A failed parse clears a flag on the instance, so after one pair of cells fails as dates or
' as numbers, this sorter never tries that kind again, even in later sorts.
Imports System.Windows.Forms

Public Class ListViewSubItemSorter
    Implements System.Collections.IComparer

    Public SortCol As Integer

    Public SortOrder As SortOrder
    ''' <summary>
    ''' Nothing sets these flags back to True, so only a new sorter tries dates or numbers again.
    ''' </summary>
    Private _tryDateType As Boolean = True
    Private _tryNumberType As Boolean = True

    Public Sub New(ByVal col As Integer)
        Me.SortCol = col
    End Sub

    Public Function CompareOrig(ByVal x As Object, _
                                ByVal y As Object) As Integer

        Dim str1 As String = _
          (CType(x, System.Windows.Forms.ListViewItem)).SubItems(Me.SortCol).Text
        Dim str2 As String = _
          (CType(y, System.Windows.Forms.ListViewItem)).SubItems(Me.SortCol).Text

        If Me.SortOrder = Windows.Forms.SortOrder.Descending Then
            Return StringHelper.Compare(str1, str2)
        Else
            Return StringHelper.Compare(str2, str1)
        End If


    End Function

    Public Function Compare(ByVal x As Object, _
                            ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        ' Both items must be ListViewItems with at least SortCol + 1 subitems; otherwise the cast
        ' or the index throws out of the sort.
        Dim str1 As String = _
          (CType(x, System.Windows.Forms.ListViewItem)).SubItems(Me.SortCol).Text
        Dim str2 As String = _
          (CType(y, System.Windows.Forms.ListViewItem)).SubItems(Me.SortCol).Text


        ' Both cells must parse; if either fails, the flag is cleared and this pair falls through
        ' to the number test.
        If _tryDateType Then
            Try
                Dim d1 As Date = Date.Parse(str1)
                Dim d2 As Date = Date.Parse(str2)
                If SortOrder = Windows.Forms.SortOrder.Descending Then
                    Return Date.Compare(d1, d2)
                Else
                    Return Date.Compare(d2, d1)
                End If

            Catch ex As Exception
                _tryDateType = False
            End Try
        End If

        If _tryNumberType Then
            Try
                Dim d1 As Double = Double.Parse(str1)
                Dim d2 As Double = Double.Parse(str2)
                ' Equal values return 0 before the direction test. Otherwise only SortOrder sets
                ' the sign: 2 against 10 with Descending gives -1. Parsing as numbers keeps 9 and
                ' 10 in numeric order rather than text order.
                If d1 = d2 Then
                    Return 0
                End If

                If SortOrder = Windows.Forms.SortOrder.Descending Then
                    If d1 > d2 Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    If d1 < d2 Then
                        Return 1
                    Else
                        Return -1
                    End If
                End If

            Catch ex As Exception
                _tryNumberType = False
            End Try
        End If
        ' Text fallback through StringHelper.Compare, which sorts empty cells before non-empty
        ' ones.
        If SortOrder = Windows.Forms.SortOrder.Descending Then
            Return StringHelper.Compare(str1, str2)
        Else
            Return StringHelper.Compare(str2, str1)
        End If

    End Function


End Class
