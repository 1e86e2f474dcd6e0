Public Class DataRowToStringItemMapping
    Inherits DataRowFormatStringConversionComparisonMapping
    '- string configured accepts an argument for:
    '- name of field to convert to a string, and a format string, which will uses String.Format when evaluating the values at compair time.
    '   ex: "DateField:yyyy-mm-dd"
    '- this will convert column "DateField" to a string, using format string "yyyy-mm-dd"

    Public Sub New()

    End Sub

    Public Sub New(ByVal colName As String)
        MyBase.New(colName)
    End Sub

    Public Sub New(ByVal colName As String, ByVal formatString As String)
        Me.New(colName)
        Me.FormatString = formatString
    End Sub

    Public Overrides Function Description() As String
        Dim s As String = "To String " & Me.ColumnName
        If Me.FormatString = "" Then
            Return s
        Else
            Return s & " " & Me.FormatString
        End If
    End Function

    Public Overrides Function Map(ByVal dr As System.Data.DataRow) As Object
        ' The column value fills placeholder {0} of FormatString, so "{0:yyyy-MM-dd}" formats a
        ' date; text outside placeholders is copied as is, and an empty FormatString maps every
        ' row to an empty string.
        Return String.Format(Me.FormatString, dr(ColumnIndex))
    End Function

End Class
