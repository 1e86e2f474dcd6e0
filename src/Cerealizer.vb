Imports System.IO
Imports System.Collections.Generic

Public Class Cerealizer
    ''' <summary>
    ''' Flush before ToArray so every value the writer holds reaches the memory stream before the
    ''' bytes are copied out.
    ''' </summary>
    Public Shared Function Cerealize(ByVal ds As DataSet) As Byte()
        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)
        Cerealize(ds, bw)
        bw.Flush()
        Return ms.ToArray
    End Function

    '''<summary>cerialize the contents of a dataset</summary>
    Public Shared Sub Cerealize(ByVal ds As DataSet, ByVal ms As BinaryWriter)

        Dim sw As New StringWriter
        ds.WriteXmlSchema(sw)
        Dim datasetSchema As String = sw.ToString
        ' The schema goes first as a length-prefixed string. DeCerealize rebuilds the tables from
        ' it and reads the table data in the same order the schema lists them.
        ms.Write(datasetSchema)

        For Each table As DataTable In ds.Tables
            Cerealize(table, ms)
        Next

    End Sub

    Private Shared Sub Cerealize(ByVal dt As DataTable, ByVal ms As BinaryWriter)

        ' The layout of each table must match DeCerealize: row count, then one null bitmap per
        ' column, then the non-null values row by row.
        Dim rows() As DataRow = liveRows(dt)
        ms.Write(rows.Length) 'The row count might be redunadnt, but I would prefer to include it here

        writeNullBitmap(dt, ms)

        'build array of types that will occur in the columns of this table....
        Dim ta() As Type = columnTypeLookup(dt)

        For i = 0 To rows.Length - 1
            Dim k() = rows(i).ItemArray
            For j = 0 To dt.Columns.Count - 1
                ' Null cells write nothing at all. The reader finds them only through the bitmap,
                ' so the bitmap and the values must agree.
                If Not rows(i).IsNull(j) Then
                    Select Case ta(j)
                        Case GetType(Boolean)
                            ms.Write(CBool(k(j)))
                        Case GetType(Byte())
                            Dim ba() As Byte = CType(k(j), Byte())
                            ' Arrays carry an Int32 length prefix so the reader knows how many
                            ' bytes to take.
                            ms.Write(ba.Length)
                            ms.Write(ba)
                        Case GetType(Byte)
                            ms.Write(CByte(k(j)))
                        Case GetType(Char())
                            Dim ca() As Char = CType(k(j), Char())
                            ms.Write(ca.Length)
                            ms.Write(ca)
                        Case GetType(Char)
                            ms.Write(CChar(k(j)))
                        Case GetType(Date)
                            Dim dd As Date = CDate(k(j))
                            ' Ticks alone would lose whether the date was Local, Utc or
                            ' Unspecified, so Kind is stored as an Int32 after it.
                            ms.Write(dd.Ticks)
                            ms.Write(CInt(dd.Kind))
                        Case GetType(Decimal)
                            ms.Write(CDec(k(j)))
                        Case GetType(Double)
                            ms.Write(CDbl(k(j)))
                        Case GetType(Integer)
                            ms.Write(CInt(k(j)))
                        Case GetType(Long)
                            ms.Write(CLng(k(j)))
                        Case GetType(SByte)
                            ms.Write(CSByte(k(j)))
                        Case GetType(Short)
                            ms.Write(CShort(k(j)))
                        Case GetType(Single)
                            ms.Write(CSng(k(j)))
                        Case GetType(String)
                            ms.Write(CStr(k(j)))
                        Case GetType(UInteger)
                            ms.Write(CUInt(k(j)))
                        Case GetType(ULong)
                            ms.Write(CULng(k(j)))
                        Case GetType(UShort)
                            ms.Write(CUShort(k(j)))
                        Case Else
                            ' Any type added here needs a matching case in DeCerealize that reads
                            ' the same bytes in the same order.
                            Throw New ArgumentException("Unknown type " & k(j).GetType.ToString)
                    End Select
                End If
            Next
        Next
    End Sub

    Private Shared Sub writeNullBitmap(ByVal dt As DataTable, ByVal ms As BinaryWriter)
        Dim rows() As DataRow = liveRows(dt)
        'a bitarray array, one for each column...
        Dim nullBits(dt.Columns.Count - 1) As BitArray

        'init these bitArrays
        For j = 0 To dt.Columns.Count - 1
            nullBits(j) = New BitArray(rows.Length)
        Next

        'populate bitset with vals for each row
        For i = 0 To rows.Length - 1
            For j = 0 To dt.Columns.Count - 1
                If rows(i).IsNull(j) Then nullBits(j).Set(i, True)
            Next
        Next

        'for reconstituting the bitset I need to know how many bytes it is encoded in.
        Dim byteCount As Integer = CInt(System.Math.Ceiling(rows.Length / 8))

        For j = 0 To dt.Columns.Count - 1
            'write a byte array for each.
            Dim ba() As Byte = New Byte(byteCount - 1) {}
            ' Bit i lands in byte i \ 8, low bit first. The BitArray(Byte()) constructor used on
            ' read unpacks the same layout.
            nullBits(j).CopyTo(ba, 0)
            ' The count is repeated for every column even though it is the same for all, because
            ' the reader reads one count before each bitmap.
            ms.Write(byteCount)
            ms.Write(ba)
        Next
    End Sub

    Public Shared Function DeCerealize(ByVal bytes() As Byte) As DataSet
        Dim ms As New MemoryStream(bytes)
        Dim bw As New BinaryReader(ms)
        Dim ds As DataSet = DeCerealize(bw)
        bw.Close()
        Return ds
    End Function

    Public Shared Function DeCerealize(ByVal ms As BinaryReader) As DataSet
        Dim schema As String = ms.ReadString
        Dim sr As New StringReader(schema)
        Dim ds As New DataSet
        ds.ReadXmlSchema(sr)
        For Each td As DataTable In ds.Tables
            DeCerealize(td, ms)
        Next
        Return ds
    End Function

    ''' <summary>
    ''' dt must already have the schema's columns in order. The rows are appended to any rows it
    ''' already holds.
    ''' </summary>
    Public Shared Sub DeCerealize(ByVal dt As DataTable, ByVal ms As BinaryReader)
        Dim rowCount As Integer = ms.ReadInt32

        'need this to correctly retrieve values for null database fields...
        Dim nullBits(dt.Columns.Count - 1) As BitArray
        For j = 0 To dt.Columns.Count - 1
            'read the byte array for each.
            Dim byteCount As Integer = ms.ReadInt32
            ' The bitmap holds byteCount * 8 bits. Bits past rowCount are zero and never read.
            nullBits(j) = New BitArray(ms.ReadBytes(byteCount))
        Next

        Dim ta() As Type = columnTypeLookup(dt)

        For i = 0 To rowCount - 1
            Dim newRow(dt.Columns.Count - 1) As Object
            For j = 0 To dt.Columns.Count - 1
                ' A null cell consumes no bytes and sets newRow(j) to DBNull.Value.
                If Not nullBits(j).Get(i) Then
                    Select Case ta(j)
                        Case GetType(Boolean)
                            newRow(j) = ms.ReadBoolean
                        Case GetType(Byte())
                            Dim byteCount As Integer = ms.ReadInt32
                            newRow(j) = ms.ReadBytes(byteCount)
                        Case GetType(Byte)
                            newRow(j) = ms.ReadByte
                        Case GetType(Char())
                            Dim charCount As Integer = ms.ReadInt32
                            newRow(j) = ms.ReadChars(charCount)
                        Case GetType(Char)
                            newRow(j) = ms.ReadChar
                        Case GetType(Date)
                            Dim t As Long = ms.ReadInt64
                            Dim k As Integer = ms.ReadInt32
                            newRow(j) = New DateTime(t, CType(k, DateTimeKind))
                        Case GetType(Decimal)
                            newRow(j) = ms.ReadDecimal
                        Case GetType(Double)
                            newRow(j) = ms.ReadDouble
                        Case GetType(Integer)
                            newRow(j) = ms.ReadInt32
                        Case GetType(Long)
                            newRow(j) = ms.ReadInt64
                        Case GetType(SByte)
                            newRow(j) = ms.ReadSByte
                        Case GetType(Short)
                            newRow(j) = ms.ReadInt16
                        Case GetType(Single)
                            newRow(j) = ms.ReadSingle
                        Case GetType(String)
                            newRow(j) = ms.ReadString
                        Case GetType(UInteger)
                            newRow(j) = ms.ReadUInt32
                        Case GetType(ULong)
                            newRow(j) = ms.ReadUInt64
                        Case GetType(UShort)
                            newRow(j) = ms.ReadUInt16
                        Case Else
                            Throw New ArgumentException("Unknown type " & ta(j).ToString)
                    End Select
                Else
                    newRow(j) = DBNull.Value
                End If
            Next
            dt.Rows.Add(newRow)
        Next
        ' AcceptChanges marks the restored rows Unchanged rather than Added, so they look like
        ' freshly loaded data.
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Both directions index this array by column position, so the column order must match the
    ''' schema.
    ''' </summary>
    Private Shared Function columnTypeLookup(ByVal dt As DataTable) As Type()
        Dim tar(dt.Columns.Count - 1) As Type
        For i = 0 To dt.Columns.Count - 1
            tar(i) = dt.Columns(i).DataType
        Next
        Return tar
    End Function

    Private Shared Function liveRows(ByVal dt As DataTable) As DataRow()
        Dim rows As New List(Of DataRow)
        For Each r As DataRow In dt.Rows
            If r.RowState <> DataRowState.Deleted Then rows.Add(r)
        Next
        Return rows.ToArray
    End Function

End Class
