Imports System.Security.Cryptography
Imports System.Text

Public Class HashHelper

    ''' <summary>
    ''' Computes the MD5 hash of the specified input into a byte array
    ''' </summary>
    ''' <param name="Input">The string to compute the hash out of</param>
    ''' <returns>The hash, as a byte array, expect it to conform to 128 bit MD5 format</returns>
    Public Shared Function GetMd5Hash(ByVal Input As String) As Byte()
        Dim md5Implementation As MD5 = MD5.Create()
        Return md5Implementation.ComputeHash(Encoding.Unicode.GetBytes(Input))
    End Function

    ''' <summary>
    ''' Translates a byte array into its (lowercase) textual hexadecimal form
    ''' </summary>
    ''' <param name="data">The byte array to translate</param>
    ''' <returns>A string lowercase (ascii) with two digits per byte</returns>
    ''' <remarks>This assumes that the output should be lowercase as is the case for MD5</remarks>
    Public Shared Function ToHexString(ByVal data() As Byte) As String
        Dim sb As New StringBuilder
        For i As Integer = 0 To data.Length - 1
            sb.Append(data(i).ToString("x2"))
        Next
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the MD5 hash as a hexadecimal  string
    ''' </summary>
    ''' <param name="Input">The string to calculate the MD5 has of (Unicode string)</param>
    ''' <returns>The hahs as a lowercase hexadecimal string</returns>
    Public Shared Function GetMd5HashHexString(ByVal Input As String) As String
        Return HashHelper.ToHexString(GetMd5Hash(Input))
    End Function
End Class
