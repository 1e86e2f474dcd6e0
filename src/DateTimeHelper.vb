''' <summary>
''' Formats a date-time as its long date, a space, then its long time.
''' </summary>
Public Class DateTimeHelper
    Public Sub New()
    End Sub


    Public Shared Function ToLongDateTimeString(ByVal d As DateTime) As String
        Return d.ToLongDateString + " " + d.ToLongTimeString
    End Function

End Class
