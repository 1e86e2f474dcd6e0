' Stand-in for ComponentOne C1Zip (C1.C1Zip), written from Replay's callers
' (src/CompressionFactory.vb, src/SerializationHelper.vb); deflate via System.IO.Compression.
'
' What the callers need and how it is met here:
' - CompressionFactory builds New C1ZStreamWriter(base, CompressionLevelEnum.BestSpeed, True) and
'   New C1ZStreamReader(base, True), for the method the program calls CompressionMethod.Zlib. The
'   Boolean is taken as "zlib framing": True writes and expects the 2-byte zlib header and the
'   Adler-32 trailer (RFC 1950) around the deflate data (RFC 1951); False means raw deflate.
' - SerializationHelper closes the whole chain through the outermost stream only: closing the
'   writer must finish the compressed data AND close the stream under it, or an encrypting
'   CryptoStream below would never write its final block. So Close always closes the base
'   stream, as the program's other path (BufferedStream) does too.
' - SerializationHelper flushes and then reads SizeCompressed/SizeUncompressed before it closes:
'   both counts must be current then. DeflateStream can't flush part-way, so the writer keeps the
'   bytes and compresses them when SizeCompressed is read or on Close (see C1ZStreamWriter).

Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.IO.Compression

Namespace C1.C1Zip

    ''' <summary>Compression level of a C1ZStreamWriter. Replay only uses BestSpeed.</summary>
    Public Enum CompressionLevelEnum
        BestSpeed
    End Enum

    ''' <summary>
    ''' A write-only stream that compresses what is written to it into baseStream. The data is
    ''' kept until Close, which writes one complete compressed stream and closes baseStream.
    ''' </summary>
    ''' <remarks>
    ''' DeflateStream cannot flush part-way on .NET Framework or Mono (its Flush leaves the data
    ''' inside the deflater), so the compressed size of what was written so far is only known
    ''' by finishing a deflate stream. The writer therefore holds the uncompressed bytes and
    ''' compresses them when SizeCompressed is read or the stream is closed, reusing that
    ''' result when nothing was written in between: SizeCompressed read after the last write is
    ''' exactly the number of bytes Close writes to baseStream.
    ''' </remarks>
    Public Class C1ZStreamWriter
        Inherits Stream

        Private ReadOnly _base As Stream
        Private ReadOnly _level As CompressionLevel
        Private ReadOnly _zlib As Boolean
        Private _data As New MemoryStream()
        Private _adler As New Adler32()
        Private _compressed As Byte()
        Private _compressedFor As Long = -1
        Private _written As Long = -1
        Private _closed As Boolean

        ''' <param name="baseStream">Stream that receives the compressed bytes.</param>
        ''' <param name="level">Compression level.</param>
        ''' <param name="zlibFraming">True: zlib header and Adler-32 trailer around the deflate data;
        ''' False: raw deflate.</param>
        Public Sub New(ByVal baseStream As Stream, ByVal level As CompressionLevelEnum, ByVal zlibFraming As Boolean)
            If baseStream Is Nothing Then Throw New ArgumentNullException(NameOf(baseStream))
            If Not baseStream.CanWrite Then Throw New ArgumentException("The base stream is not writable.", NameOf(baseStream))
            _base = baseStream
            _zlib = zlibFraming
            _level = ToFrameworkLevel(level)
        End Sub

        Private Shared Function ToFrameworkLevel(ByVal level As CompressionLevelEnum) As CompressionLevel
            Select Case level
                Case CompressionLevelEnum.BestSpeed
                    Return CompressionLevel.Fastest
                Case Else
                    Return CompressionLevel.Optimal
            End Select
        End Function

        ''' <summary>
        ''' Compressed size of everything written so far, zlib header and trailer included: the
        ''' number of bytes Close writes to the base stream (after Close, the number it wrote).
        ''' </summary>
        Public ReadOnly Property SizeCompressed As Long
            Get
                If _written >= 0 Then Return _written
                Return Compressed().LongLength
            End Get
        End Property

        ''' <summary>Bytes written to this stream so far.</summary>
        Public ReadOnly Property SizeUncompressed As Long
            Get
                Return _data.Length
            End Get
        End Property

        ''' <summary>The complete compressed form of the data written so far.</summary>
        Private Function Compressed() As Byte()
            If _compressed IsNot Nothing AndAlso _compressedFor = _data.Length Then Return _compressed
            Dim output As New MemoryStream(CInt(Math.Min(Integer.MaxValue, _data.Length \ 2 + 64)))
            If _zlib Then
                ' CMF 0x78: deflate with a 32K window. FLG 0x01: fastest level, no preset
                ' dictionary, check bits making CMF*256+FLG a multiple of 31.
                output.WriteByte(&H78)
                output.WriteByte(&H1)
            End If
            Dim headerLength As Long = output.Length
            Using deflate As New DeflateStream(output, _level, True)
                deflate.Write(_data.GetBuffer(), 0, CInt(_data.Length))
            End Using
            If output.Length = headerLength Then
                ' The deflater gave nothing for empty input: write an empty final block (fixed
                ' codes, end-of-block only) so that a reader finds valid deflate data.
                output.WriteByte(&H3)
                output.WriteByte(&H0)
            End If
            If _zlib Then
                Dim a As UInteger = _adler.Value
                output.WriteByte(CByte(a >> 24))
                output.WriteByte(CByte((a >> 16) And &HFFUI))
                output.WriteByte(CByte((a >> 8) And &HFFUI))
                output.WriteByte(CByte(a And &HFFUI))
            End If
            _compressed = output.ToArray()
            _compressedFor = _data.Length
            Return _compressed
        End Function

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return Not _closed
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            If _closed Then Throw New ObjectDisposedException(Me.GetType().Name)
            If buffer Is Nothing Then Throw New ArgumentNullException(NameOf(buffer))
            If offset < 0 OrElse count < 0 OrElse offset > buffer.Length - count Then
                Throw New ArgumentOutOfRangeException(NameOf(count))
            End If
            If count = 0 Then Return
            _adler.Update(buffer, offset, count)
            _data.Write(buffer, offset, count)
        End Sub

        ''' <summary>Flushes the base stream. The compressed bytes reach it on Close.</summary>
        Public Overrides Sub Flush()
            If _closed Then Return
            _base.Flush()
        End Sub

        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        ''' <summary>Writes the compressed data to the base stream, then closes the base stream.</summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not _closed Then
                _closed = True
                Try
                    Dim bytes As Byte() = Compressed()
                    _base.Write(bytes, 0, bytes.Length)
                    _written = bytes.LongLength
                    _base.Flush()
                Finally
                    _compressed = Nothing
                    _data = New MemoryStream(0)
                    _base.Close()
                    MyBase.Dispose(disposing)
                End Try
            Else
                MyBase.Dispose(disposing)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A read-only stream that decompresses what it reads from baseStream. Closing it closes
    ''' baseStream.
    ''' </summary>
    Public Class C1ZStreamReader
        Inherits Stream

        Private ReadOnly _base As Stream
        Private ReadOnly _zlib As Boolean
        Private _deflate As DeflateStream
        Private _closed As Boolean
        Private _ended As Boolean

        ''' <param name="baseStream">Stream to read the compressed bytes from.</param>
        ''' <param name="zlibFraming">True: the data starts with a zlib header (a stream without one
        ''' is read as raw deflate); False: raw deflate.</param>
        Public Sub New(ByVal baseStream As Stream, ByVal zlibFraming As Boolean)
            If baseStream Is Nothing Then Throw New ArgumentNullException(NameOf(baseStream))
            If Not baseStream.CanRead Then Throw New ArgumentException("The base stream is not readable.", NameOf(baseStream))
            _base = baseStream
            _zlib = zlibFraming
        End Sub

        Private Sub Start()
            Dim source As Stream = _base
            If _zlib Then
                Dim head(1) As Byte
                Dim got As Integer = 0
                While got < 2
                    Dim n As Integer = _base.Read(head, got, 2 - got)
                    If n <= 0 Then Exit While
                    got += n
                End While
                If got = 0 Then
                    _ended = True
                    Return
                End If
                Dim isHeader As Boolean = got = 2 AndAlso (head(0) And &HF) = 8 AndAlso (head(0) >> 4) <= 7 _
                    AndAlso ((CInt(head(0)) << 8) Or head(1)) Mod 31 = 0
                If isHeader Then
                    If (head(1) And &H20) <> 0 Then
                        Throw New InvalidDataException("Compressed data needs a preset dictionary, which is not supported.")
                    End If
                Else
                    source = New PrefixedReadStream(head, got, _base)
                End If
            End If
            _deflate = New DeflateStream(source, CompressionMode.Decompress, True)
        End Sub

        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            If _closed Then Throw New ObjectDisposedException(Me.GetType().Name)
            If buffer Is Nothing Then Throw New ArgumentNullException(NameOf(buffer))
            If offset < 0 OrElse count < 0 OrElse offset > buffer.Length - count Then
                Throw New ArgumentOutOfRangeException(NameOf(count))
            End If
            If count = 0 OrElse _ended Then Return 0
            If _deflate Is Nothing Then
                Start()
                If _ended Then Return 0
            End If
            Dim n As Integer = _deflate.Read(buffer, offset, count)
            If n <= 0 Then
                _ended = True
                Return 0
            End If
            Return n
        End Function

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return Not _closed
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not _closed Then
                _closed = True
                Try
                    If _deflate IsNot Nothing Then _deflate.Dispose()
                Finally
                    _base.Close()
                    MyBase.Dispose(disposing)
                End Try
            Else
                MyBase.Dispose(disposing)
            End If
        End Sub
    End Class

    ''' <summary>Adler-32 checksum (RFC 1950).</summary>
    Friend NotInheritable Class Adler32
        Private Const Modulus As UInteger = 65521UI
        Private _a As UInteger = 1UI
        Private _b As UInteger = 0UI

        Public Sub Update(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            Dim i As Integer = offset
            Dim remaining As Integer = count
            While remaining > 0
                ' 5552 is the longest run whose sums cannot overflow 32 bits before the modulo.
                Dim run As Integer = Math.Min(remaining, 5552)
                For j As Integer = 0 To run - 1
                    _a += buffer(i + j)
                    _b += _a
                Next
                _a = _a Mod Modulus
                _b = _b Mod Modulus
                i += run
                remaining -= run
            End While
        End Sub

        Public ReadOnly Property Value As UInteger
            Get
                Return (_b << 16) Or _a
            End Get
        End Property
    End Class

    ''' <summary>Reads some bytes already taken from a stream, then the rest of that stream.</summary>
    Friend NotInheritable Class PrefixedReadStream
        Inherits Stream

        Private ReadOnly _prefix As Byte()
        Private ReadOnly _prefixLength As Integer
        Private _prefixPos As Integer
        Private ReadOnly _inner As Stream

        Public Sub New(ByVal prefix As Byte(), ByVal prefixLength As Integer, ByVal inner As Stream)
            _prefix = prefix
            _prefixLength = prefixLength
            _inner = inner
        End Sub

        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            If count <= 0 Then Return 0
            If _prefixPos < _prefixLength Then
                Dim n As Integer = Math.Min(count, _prefixLength - _prefixPos)
                Array.Copy(_prefix, _prefixPos, buffer, offset, n)
                _prefixPos += n
                Return n
            End If
            Return _inner.Read(buffer, offset, count)
        End Function

        Public Overrides Sub Flush()
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub
    End Class

End Namespace
