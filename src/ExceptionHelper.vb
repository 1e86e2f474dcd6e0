''' <summary>
''' Joins the messages of an exception and each inner exception, outermost first, one per line;
''' Nothing yields an empty string.
''' </summary>
Public Class ExceptionHelper
    Public Shared Function NestedExceptionText(ByVal ex As Exception) As String
        Dim depth As Integer
        Dim sb As New Text.StringBuilder
        Do While ex IsNot Nothing
            If depth > 0 Then
                sb.Append(vbCrLf)
            End If
            sb.Append(ex.Message)
            ex = ex.InnerException
            depth += 1
        Loop

        Return sb.ToString

    End Function


End Class
