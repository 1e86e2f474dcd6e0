Imports System.IO

Public Class CompressionFactory

    ''' <summary>
    ''' Defaults to Zlib, so a new factory compresses unless this field is changed through the
    ''' property before a stream is requested.
    ''' </summary>
    Private _compressionMethod As CompressionMethod = CompressionMethod.Zlib

    Public Sub New()

    End Sub

    Public Property CompressionMethod() As CompressionMethod
        Get
            Return _compressionMethod
        End Get
        Set(ByVal Value As CompressionMethod)
            _compressionMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' Provides the write stream of data
    ''' </summary>
    Public Function StreamWriter(ByVal baseStream As Stream) As Stream
        ' StreamReader chooses by the same switch, so data should be read back with the method it
        ' was written under.
        Select Case _compressionMethod
            Case CompressionMethod.Zlib
                Return New C1.C1Zip.C1ZStreamWriter(baseStream, C1.C1Zip.CompressionLevelEnum.BestSpeed, True)
            Case Else
                ' Any method other than Zlib leaves the data uncompressed and only adds buffering
                ' over the base stream.
                Return New BufferedStream(baseStream)
        End Select
    End Function

    ''' <summary>
    ''' Provides the read stream of data
    ''' </summary>
    Public Function StreamReader(ByVal baseStream As Stream) As Stream
        Select Case _compressionMethod
            Case CompressionMethod.Zlib
                Return New C1.C1Zip.C1ZStreamReader(baseStream, True)
            Case Else
                ' Pairs with the uncompressed branch of StreamWriter.
                Return New BufferedStream(baseStream)
        End Select
    End Function
End Class
