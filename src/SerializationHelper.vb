' Turns objects into XML streams and back, through optional encryption and compression layers.
' Serialize wraps the output stream in the cipher first and the compressor second, so data is
' compressed before it is encrypted. Deserialize peels the layers off in the same order. For
' CompactDataSetRepositoryObject, a binary DataSet block precedes the XML, and the reader must be
' told this through the SerializationMethod that Serialize reports in its statistics. Also
' provides string formats for colors and fonts, an XML-friendly font proxy, and a binary
' serializability probe.
Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports System.Data
Imports System.Security.Cryptography
Imports C1.C1Zip
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization


''' <summary>
''' Helper Methods, to be used for serializing and deserializing to and from text streams
''' </summary>
Public Class SerializationHelper

    Private Enum ColorFormat
        NamedColor
        ARGBColor
    End Enum

    Public Enum SerializationMethod
        XML
        XMLCompactDataSet
    End Enum

    Public Class SerializationStatistics
        Public SizeCompressed As Long
        Public SizeUncompressed As Long
        Public SerializationMethod As SerializationMethod = SerializationMethod.XML
    End Class

    ''' <summary>
    ''' Each layer is wrapped in Stream.Synchronized. Closing the outermost writer at the end is
    ''' what finishes the chain, including the cipher's final block.
    ''' </summary>
    Public Shared Function Serialize(ByVal o As Object, ByVal ser As XmlSerializer, ByVal outStream As Stream, ByVal compFact As CompressionFactory, ByVal encFact As SymmetricAlgorithmFactory) As SerializationStatistics
        Dim writer As Stream = Stream.Synchronized(outStream)
        Dim stat As SerializationStatistics = New SerializationStatistics()
        Dim encStream As CryptoStream = Nothing
        If Not encFact Is Nothing Then
            encStream = New CryptoStream(writer, encFact.Transform.CreateEncryptor, CryptoStreamMode.Write)
            writer = Stream.Synchronized(encStream)
        End If
        Dim zwriter As Stream = Nothing
        If Not compFact Is Nothing Then
            zwriter = compFact.StreamWriter(writer)
            writer = Stream.Synchronized(zwriter)
        End If
        ' The DataSet is written in binary first and the object's XML follows on the same stream.
        ' The caller must keep stat.SerializationMethod so the reading side can pass
        ' XMLCompactDataSet.
        If TypeOf o Is CompactDataSetRepositoryObject Then
            stat.SerializationMethod = SerializationMethod.XMLCompactDataSet
            Dim bw As BinaryWriter = New BinaryWriter(writer)
            Cerealizer.Cerealize(CType(o, CompactDataSetRepositoryObject).DataSet, bw)
            bw.Flush()
        End If
        ser.Serialize(writer, o)
        writer.Flush()
        ' Sizes are filled in only when the compressor is a C1ZStreamWriter; otherwise both stay
        ' 0.
        Dim czwriter As C1ZStreamWriter = TryCast(zwriter, C1ZStreamWriter)
        If Not czwriter Is Nothing Then
            stat.SizeCompressed = czwriter.SizeCompressed
            stat.SizeUncompressed = czwriter.SizeUncompressed
        End If
        writer.Close()
        Return stat
    End Function

    ''' <summary>
    ''' Deserializes object from stream using Plain XML serialization.
    ''' </summary>
    Public Shared Function Deserialize(ByVal ser As XmlSerializer, ByVal inStream As Stream, ByVal compFact As CompressionFactory, ByVal encFact As SymmetricAlgorithmFactory) As Object
        Return Deserialize(ser, inStream, compFact, encFact, SerializationMethod.XML)
    End Function
    ''' <summary>
    ''' Deserializes object from stream using given serialization method
    ''' </summary>
    Public Shared Function Deserialize(ByVal ser As XmlSerializer, ByVal inStream As Stream, ByVal compFact As CompressionFactory, ByVal encFact As SymmetricAlgorithmFactory, ByVal method As SerializationMethod) As Object
        Dim reader As Stream = Stream.Synchronized(inStream)
        Dim encStream As CryptoStream = Nothing
        If Not encFact Is Nothing Then
            ' The IV is traced only when at least one of its bytes is nonzero.
            If Not Array.TrueForAll(Of Byte)(encFact.Transform.IV, AddressOf isZero) Then
                TraceLog.Log(TraceLog.TraceDetailLevel.Trace, ArrayHelper.ToString(encFact.Transform.IV))
            End If

            ' The decryptor sits directly on the input and decompression reads from it, mirroring
            ' the write order. Factories must match those used when writing.
            encStream = New CryptoStream(reader, encFact.Transform.CreateDecryptor, CryptoStreamMode.Read)
            reader = Stream.Synchronized(encStream)
        End If
        Dim zreader As Stream = Nothing
        If Not compFact Is Nothing Then
            zreader = compFact.StreamReader(reader)
            reader = Stream.Synchronized(zreader)
        End If
        Dim result As Object
        ' Method must match what Serialize recorded. The binary DataSet is consumed first, leaving
        ' the stream positioned at the XML, which is then cast and given the DataSet back.
        If method = SerializationMethod.XMLCompactDataSet Then

            Dim dataSetReader As BinaryReader = New BinaryReader(reader)
            Dim ds As DataSet = Cerealizer.DeCerealize(dataSetReader)
            result = ser.Deserialize(reader)
            CType(result, CompactDataSetRepositoryObject).DataSet = ds
        Else
            result = ser.Deserialize(reader)
        End If
        reader.Close()

        Return result
    End Function

    Private Shared Function isZero(ByVal value As Byte) As Boolean
        Return value = 0
    End Function

    ''' <summary>
    ''' Serializes the specified color.
    ''' </summary>
    ''' <param name="c">The color to serialize.</param>
    ''' <returns>If the color is empty, this method returns null, if the color is a named color, a named colorstring, 
    ''' otherwise, an argbcolors tring
    ''' </returns>
    Public Shared Function SerializeColor(ByVal c As Color) As String
        ' Color.Empty maps to Nothing. Color.Red gives "NamedColor:Red", and Color.FromArgb(128,
        ' 10, 20, 30) gives "ARGBColor:128:10:20:30", because the enum formats by member name.
        If c.Equals(Color.Empty) Then
            Return Nothing
        End If
        If c.IsNamedColor Then
            Return String.Format("{0}:{1}", ColorFormat.NamedColor, c.Name)
        Else
            Return String.Format("{0}:{1}:{2}:{3}:{4}", ColorFormat.ARGBColor, c.A, c.R, c.G, c.B)
        End If
    End Function


    Public Shared Function DeserializeColor(ByVal colorString As String) As Color
        ' VB string comparison treats Nothing as "", so both a null and an empty string give
        ' Color.Empty, matching what SerializeColor emits for an empty color.
        If colorString = "" Then
            Return Color.Empty
        End If
        Dim parts() As String = colorString.Split(":"c)
        ' The prefix is parsed ignoring case. An unknown name throws, while a numeric prefix such
        ' as "5" parses to an undefined value and falls to Case Else.
        Dim format As ColorFormat = CType([Enum].Parse(GetType(ColorFormat), parts(0), True), ColorFormat)
        Dim alpha As Integer
        Dim green As Integer
        Dim red As Integer
        Dim blue As Integer

        Select Case format
            Case ColorFormat.NamedColor
                Return Color.FromName(parts(1))

            Case ColorFormat.ARGBColor
                alpha = Integer.Parse(parts(1))
                red = Integer.Parse(parts(2))
                green = Integer.Parse(parts(3))
                blue = Integer.Parse(parts(4))
                Return Color.FromArgb(alpha, red, green, blue)
            ' Reached only for numeric prefixes outside the enum, for example "5:1:2:3:4" returns
            ' Color.Empty.
            Case Else
                Return Color.Empty
        End Select
    End Function
    ''' <summary>
    ''' Serializes the specified font.
    ''' </summary>
    ''' <param name="f">The font to serialize.</param>
    ''' <returns>If the font is not an empty font, we build up a fontstring of 
    ''' format familyname:size, otherwise, an empty font
    ''' </returns>
    Public Shared Function SerializeFont(ByVal f As Font) As String
        ' Only family name and point size are kept; style flags are dropped. A 9.75 point Arial
        ' becomes "Arial:9.75", with the number formatted in the current culture, as CSng in
        ' DeserializeFont also parses it.
        If f Is Nothing Then
            Return Nothing
        End If
        Dim sb As StringBuilder = New StringBuilder()
        sb.Append(f.FontFamily.Name)
        sb.Append(":")
        sb.Append(f.SizeInPoints)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Deserializes the font.
    ''' </summary>
    ''' <param name="fontString">The font string.</param>
    ''' <returns>The font, parsed</returns>
    Public Shared Function DeserializeFont(ByVal fontString As String) As Font
        ' Any failure, including a null string, a missing size part or an unknown family, returns
        ' Nothing instead of throwing.
        Try
            Dim parts() As String = fontString.Split(":"c)
            Return New Font(parts(0), CSng(parts(1)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Mostly for easier referencing in XML serialization, we have this class daisy chained to the font hierarchy
    ''' </summary>
    Public Shared Function GetFontSerializableProxy(ByVal f As Font) As FontSerializableProxy
        If f Is Nothing Then
            Return Nothing
        End If
        Return New FontSerializableProxy(f)
    End Function

    ''' <summary>
    ''' Only the public fields are written by XmlSerializer. The Font property is ignored and a new
    ''' Font is rebuilt from the fields on every get, so callers should dispose what they take.
    ''' </summary>
    Public Class FontSerializableProxy
        Public FontFamily As String
        Public Size As Single
        Public Bold As Boolean
        Public Underline As Boolean
        Public Italic As Boolean
        Public Strikeout As Boolean

        Public Sub New()
            'parameterless constructor for serialization purposes
        End Sub
        Public Sub New(ByVal f As Font)
            Me.Font = f
        End Sub
        <XmlIgnore()> _
        Public Property Font() As Font
            Get
                ' Flags are ORed onto Regular, so Bold and Italic both set gives Bold Or Italic.
                Dim fs As FontStyle = FontStyle.Regular
                If Bold Then
                    fs = fs Or FontStyle.Bold
                End If
                If Underline Then
                    fs = fs Or FontStyle.Underline
                End If
                If Italic Then
                    fs = fs Or FontStyle.Italic
                End If
                If Strikeout Then
                    fs = fs Or FontStyle.Strikeout
                End If
                Return New Font(FontFamily, Size, fs)
            End Get
            Set(ByVal value As Font)
                ' Copies the font into plain fields; a null value throws here.
                FontFamily = value.FontFamily.Name
                Size = value.Size
                Bold = value.Bold
                Underline = value.Underline
                Italic = value.Italic
                Strikeout = value.Strikeout
            End Set
        End Property
    End Class



    ''' <summary>
    ''' String-based variant. Errors are logged and turned into Nothing, so a null result can mean
    ''' either a failure or nothing to return.
    ''' </summary>
    <Obsolete()> _
    Public Shared Function Serialize(ByVal ser As XmlSerializer, ByVal o As Object) As String
        Dim writer As StringWriter = New StringWriter()
        Try
            ser.Serialize(writer, o)
            Return writer.ToString()
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        Finally
            writer.Close()
        End Try
    End Function

    <Obsolete()> _
    Public Shared Function Deserialize(ByVal ser As XmlSerializer, ByVal s As String) As Object
        ' Any exception while reading, including a null string, is logged and yields Nothing.
        Try
            Dim tr As StringReader = New StringReader(s)
            Dim o As Object = ser.Deserialize(tr)
            tr.Close()
            Return o
        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks wether an object is serializable with the default formatter.
    ''' </summary>
    Public Shared Function IsSerializable(ByVal obj As Object) As Boolean
        ' Runs a full BinaryFormatter pass into memory and treats any exception as not
        ' serializable, so its cost equals a real serialization of the whole object graph.
        Try
            Dim ms As MemoryStream = New MemoryStream()
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            formatter.Serialize(ms, obj)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

End Class
