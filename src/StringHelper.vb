' Shared string routines used across the program, for example by ListViewSubItemSorter for its
' text ordering. Every member is Shared and works only on its arguments, apart from one shared
' encoder.
Imports System.Text

Public Class StringHelper
    ''' <summary>
    ''' One encoder serves both Base64 routines, so encoding and decoding always use UTF-8.
    ''' </summary>
    Private Shared utf8 As New System.Text.UTF8Encoding()

    ''' <summary>
    ''' Puts sep between items and keeps empty ones: a, empty and b joined with a comma give a,,b.
    ''' </summary>
    Public Shared Function ProperJoin(ByVal strings() As String, _
                                      ByVal sep As Char) As String
        Dim sb As New StringBuilder
        For i As Integer = 0 To strings.Length - 1
            If i > 0 Then
                sb.Append(sep)
            End If
            sb.Append(strings(i))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Skips empty entries, and counter keeps a separator from leading: empty, a, empty, b give
    ''' a,b.
    ''' </summary>
    Public Shared Function ProperJoinIgnoreEmpty(ByVal strings() As String, _
                                                 ByVal sep As Char) As String
        Dim sb As New StringBuilder
        Dim counter As Integer
        For i As Integer = 0 To strings.Length - 1
            Dim s As String = strings(i)
            If s <> "" Then
                If counter > 0 Then
                    sb.Append(sep)
                End If
                sb.Append(s)
                counter += 1
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns at most count leading characters: hello with 3 gives hel, and hi with 5 gives hi. A
    ''' negative count throws from Substring.
    ''' </summary>
    Public Shared Function SubString(ByVal s As String, _
                                     ByVal count As Integer) As String
        If s = "" Then
            Return s
        Else
            Dim maxLengthToReturn As Integer = Math.Min(count, s.Length)
            Return s.Substring(0, maxLengthToReturn)
        End If
    End Function


    Public Shared Function ReplaceNonPrintingChars(ByVal s As String) As String
        ' Uses the full length as the limit; for null input the overload returns Nothing before
        ' the 0 is ever used.
        Return ReplaceNonPrintingChars(s, If(s Is Nothing, 0, s.Length))
    End Function

    ''' <summary>
    ''' Turns every control character, such as tab or newline, into a space and then keeps the first
    ''' maxLen characters: a tab b with maxLen 2 gives a and a space. Empty input returns Nothing
    ''' rather than an empty string.
    ''' </summary>
    Public Shared Function ReplaceNonPrintingChars(ByVal s As String, _
                                                   ByVal maxLen As Integer) As String
        If s = "" Then
            Return Nothing
        Else
            Dim ca() As Char = s.ToCharArray
            For i As Integer = 0 To s.Length - 1
                If Char.IsControl(ca(i)) Then
                    ca(i) = " "c
                End If
            Next
            Return New String(ca, 0, Math.Min(maxLen, s.Length))
        End If
    End Function

    ''' <summary>
    ''' Empty sorts before non-empty, two empties are equal, and all other pairs use the
    ''' culture-sensitive, case-sensitive String.Compare.
    ''' </summary>
    Public Shared Function Compare(ByVal x As String, _
                                   ByVal y As String) As Integer
        Dim result As Integer
        If x = "" Then
            If y = "" Then
                result = 0
            Else
                result = -1
            End If
        Else
            If y = "" Then
                result = 1
            Else
                result = String.Compare(x, y)
            End If
        End If
        Return result
    End Function


    Public Shared Function CaseInsensitiveCompare(ByVal x As String, _
                                                  ByVal y As String) As Integer
        Dim result As Integer
        If x = "" Then
            If y = "" Then
                result = 0
            Else
                result = -1
            End If
        Else
            If y = "" Then
                result = 1
            Else
                ' Upper-casing both sides first makes abc and ABC compare as equal.
                result = String.Compare(x.ToUpper, y.ToUpper)
            End If
        End If
        Return result
    End Function

    Public Shared Function ToHexString(ByVal bytes() As Byte) As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To bytes.Length - 1
            ' Two digits a byte, so byte 10 appends "0a" and byte 255 appends "ff".
            sb.Append(bytes(i).ToString("x2"))
        Next
        Return sb.ToString
    End Function


    ''' <summary>
    ''' For example, hi becomes the bytes 0x68 0x69 and then aGk=.
    ''' </summary>
    Public Shared Function ToUTF8Base64(ByVal s As String) As String
        Dim bytes() As Byte = utf8.GetBytes(s)
        Return System.Convert.ToBase64String(bytes)
    End Function

    Public Shared Function FromUTF8Base64(ByVal s As String) As String
        ' Text that is not valid Base64 makes FromBase64String throw a FormatException.
        Dim bytes() As Byte = System.Convert.FromBase64String(s)
        Return utf8.GetString(bytes)
    End Function

    ''' <summary>
    ''' Strips the {0: prefix and the } suffix, so {0:N2} with spaces around it gives N2. Trimmed
    ''' text without both ends comes back as it is, and blank input gives Nothing.
    ''' </summary>
    Public Shared Function SingleObjectFormatMaskToDisplay(ByVal s As String) As String
        If s = "" Then
            Return Nothing
        End If
        Dim hit As String = s.Trim
        If hit = "" Then
            Return Nothing
        End If
        If hit.StartsWith("{0:") AndAlso hit.EndsWith("}") Then
            Return hit.Substring(3, hit.Length - 4)
        Else
            Return hit
        End If
    End Function

    ''' <summary>
    ''' Reverses the routine above: N2 becomes {0:N2}, and text already wrapped comes back
    ''' unchanged, so repeated calls never wrap twice.
    ''' </summary>
    Public Shared Function SingleObjectFormatDisplayToMask(ByVal s As String) As String
        If s = "" Then
            Return Nothing
        End If
        Dim hit As String = s.Trim
        If hit = "" Then
            Return Nothing
        End If
        If Not hit.StartsWith("{0:") OrElse Not hit.EndsWith("}") Then
            Return "{0:" & hit & "}"
        Else
            Return hit
        End If
    End Function

End Class
