' Converts a DataSet to a binary byte stream and back again. The stream starts with the dataset's
' XML schema as a length-prefixed string. Each table follows in collection order with its row
' count, one null bitmap per column, and then the non-null cells row by row, each written in a
' fixed form chosen by the column's DataType. Reading rebuilds the schema first, so tables and
' columns come back in the writer's order and the reader consumes the same byte sequence.
Imports System.IO
Imports System.Collections.Generic

Public Class Cerealizer
    Public Shared Function Cerealize(ByVal ds As DataSet) As Byte()
        Dim ms As New MemoryStream
        Dim writer As New BinaryWriter(ms)
        ' The overload below writes into the memory stream; the flush makes sure buffered bytes
        ' reach it before ToArray copies them out.
        Cerealize(ds, writer)
        writer.Flush()
        Return ms.ToArray
    End Function

    '''<summary>cerialize the contents of a dataset</summary>
    Public Shared Sub Cerealize(ByVal ds As DataSet, ByVal writer As BinaryWriter)

        Dim sw As New StringWriter
        ds.WriteXmlSchema(sw)
        Dim datasetSchema As String = sw.ToString
        ' BinaryWriter prefixes the string with its encoded length, which ReadString in
        ' DeCerealize relies on to know where the schema ends.
        writer.Write(datasetSchema)

        ' Table data carries no name tag, so it works only because DeCerealize walks the tables
        ' built from this same schema in the same order.
        For Each table As DataTable In ds.Tables
            Cerealize(table, writer)
        Next

    End Sub

    Private Shared Sub Cerealize(ByVal dt As DataTable, ByVal writer As BinaryWriter)

        ' Deleted rows are left out because their current values cannot be read. writeNullBitmap
        ' applies the same filter, so the row count, bitmap bit indices and value rows all line
        ' up.
        Dim rows() As DataRow = liveRows(dt)
        writer.Write(rows.Length) 'The row count might be redunadnt, but I would prefer to include it here

        ' The bitmaps go before any values so the reader knows which cells have no bytes at all.
        writeNullBitmap(dt, writer)

        'build array of types that will occur in the columns of this table....
        Dim ta() As Type = columnTypeLookup(dt)

        For i = 0 To rows.Length - 1
            Dim k() = rows(i).ItemArray
            For j = 0 To dt.Columns.Count - 1
                ' A null cell writes nothing. The bitmap alone tells the reader to skip it, so the
                ' value stream holds only non-null cells in row-major order.
                If Not rows(i).IsNull(j) Then
                    Select Case ta(j)
                        Case GetType(Boolean)
                            writer.Write(CBool(k(j)))
                        Case GetType(Byte())
                            Dim ba() As Byte = CType(k(j), Byte())
                            ' The arrays get an Int32 element count first, because the reader has
                            ' no other way to know how many bytes or chars to read.
                            writer.Write(ba.Length)
                            writer.Write(ba)
                        Case GetType(Byte)
                            writer.Write(CByte(k(j)))
                        Case GetType(Char())
                            Dim ca() As Char = CType(k(j), Char())
                            writer.Write(ca.Length)
                            writer.Write(ca)
                        Case GetType(Char)
                            writer.Write(CChar(k(j)))
                        Case GetType(Date)
                            Dim dd As Date = CDate(k(j))
                            ' Ticks alone would lose whether the time is local, UTC or
                            ' unspecified, so Kind is written as an Int32 and restored with it.
                            writer.Write(dd.Ticks)
                            writer.Write(CInt(dd.Kind))
                        Case GetType(Decimal)
                            writer.Write(CDec(k(j)))
                        Case GetType(Double)
                            writer.Write(CDbl(k(j)))
                        Case GetType(Integer)
                            writer.Write(CInt(k(j)))
                        Case GetType(Long)
                            writer.Write(CLng(k(j)))
                        Case GetType(SByte)
                            writer.Write(CSByte(k(j)))
                        Case GetType(Short)
                            writer.Write(CShort(k(j)))
                        Case GetType(Single)
                            writer.Write(CSng(k(j)))
                        Case GetType(String)
                            writer.Write(CStr(k(j)))
                        Case GetType(UInteger)
                            writer.Write(CUInt(k(j)))
                        Case GetType(ULong)
                            writer.Write(CULng(k(j)))
                        Case GetType(UShort)
                            writer.Write(CUShort(k(j)))
                        Case Else
                            ' The message names the value's runtime type, while the choice of
                            ' branch was made from the column's DataType.
                            Throw New ArgumentException("Unknown type " & k(j).GetType.ToString)
                    End Select
                End If
            Next
        Next
    End Sub

    Private Shared Sub writeNullBitmap(ByVal dt As DataTable, ByVal writer As BinaryWriter)
        Dim rows() As DataRow = liveRows(dt)
        'a bitarray array, one for each column...
        Dim nullBits(dt.Columns.Count - 1) As BitArray

        'init these bitArrays
        For j = 0 To dt.Columns.Count - 1
            ' There is one bit per live row, all clear until a null is found.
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
            ' CopyTo packs bit i into byte i\8, low bit first. The BitArray(Byte()) constructor in
            ' DeCerealize unpacks the same layout.
            nullBits(j).CopyTo(ba, 0)
            ' The byte count is repeated for every column even though it is the same for each,
            ' because the reader reads one count per bitmap.
            writer.Write(byteCount)
            writer.Write(ba)
        Next
    End Sub

    Public Shared Function DeCerealize(ByVal bytes() As Byte) As DataSet
        Dim ms As New MemoryStream(bytes)
        Dim reader As New BinaryReader(ms)
        Dim ds As DataSet = DeCerealize(reader)
        ' Closing the reader also closes the memory stream over the input bytes.
        reader.Close()
        Return ds
    End Function

    ''' <summary>
    ''' The reader must be positioned at the schema string that Cerealize wrote first.
    ''' </summary>
    Public Shared Function DeCerealize(ByVal reader As BinaryReader) As DataSet
        Dim schema As String = reader.ReadString
        Dim sr As New StringReader(schema)
        Dim ds As New DataSet
        ' The schema creates the tables and columns with their DataTypes, and columnTypeLookup
        ' uses those to pick each cell's read branch.
        ds.ReadXmlSchema(sr)
        For Each td As DataTable In ds.Tables
            DeCerealize(td, reader)
        Next
        Return ds
    End Function

    Public Shared Sub DeCerealize(ByVal dt As DataTable, ByVal reader As BinaryReader)
        Dim rowCount As Integer = reader.ReadInt32

        'need this to correctly retrieve values for null database fields...
        Dim nullBits(dt.Columns.Count - 1) As BitArray
        For j = 0 To dt.Columns.Count - 1
            'read the byte array for each.
            Dim byteCount As Integer = reader.ReadInt32
            ' The rebuilt bitmap holds byteCount*8 bits, which can be more than rowCount. The
            ' padding bits are zero and are never consulted, because i stays below rowCount.
            nullBits(j) = New BitArray(reader.ReadBytes(byteCount))
        Next

        Dim ta() As Type = columnTypeLookup(dt)

        For i = 0 To rowCount - 1
            Dim newRow(dt.Columns.Count - 1) As Object
            For j = 0 To dt.Columns.Count - 1
                ' A null cell consumes no bytes and sets newRow(j) to DBNull.Value.
                If Not nullBits(j).Get(i) Then
                    Select Case ta(j)
                        Case GetType(Boolean)
                            newRow(j) = reader.ReadBoolean
                        Case GetType(Byte())
                            Dim byteCount As Integer = reader.ReadInt32
                            newRow(j) = reader.ReadBytes(byteCount)
                        Case GetType(Byte)
                            newRow(j) = reader.ReadByte
                        Case GetType(Char())
                            Dim charCount As Integer = reader.ReadInt32
                            newRow(j) = reader.ReadChars(charCount)
                        Case GetType(Char)
                            newRow(j) = reader.ReadChar
                        Case GetType(Date)
                            Dim t As Long = reader.ReadInt64
                            Dim k As Integer = reader.ReadInt32
                            newRow(j) = New DateTime(t, CType(k, DateTimeKind))
                        Case GetType(Decimal)
                            newRow(j) = reader.ReadDecimal
                        Case GetType(Double)
                            newRow(j) = reader.ReadDouble
                        Case GetType(Integer)
                            newRow(j) = reader.ReadInt32
                        Case GetType(Long)
                            newRow(j) = reader.ReadInt64
                        Case GetType(SByte)
                            newRow(j) = reader.ReadSByte
                        Case GetType(Short)
                            newRow(j) = reader.ReadInt16
                        Case GetType(Single)
                            newRow(j) = reader.ReadSingle
                        Case GetType(String)
                            newRow(j) = reader.ReadString
                        Case GetType(UInteger)
                            newRow(j) = reader.ReadUInt32
                        Case GetType(ULong)
                            newRow(j) = reader.ReadUInt64
                        Case GetType(UShort)
                            newRow(j) = reader.ReadUInt16
                        Case Else
                            Throw New ArgumentException("Unknown type " & ta(j).ToString)
                    End Select
                Else
                    newRow(j) = DBNull.Value
                End If
            Next
            ' Rows.Add assigns the values by column position, so newRow must follow the schema's
            ' column order. Schema constraints are checked as each row is added.
            dt.Rows.Add(newRow)
        Next
        ' The restored rows become Unchanged, so the dataset has no pending changes. The row
        ' states from before serialization are not kept.
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Builds an array indexed like the columns so each cell's type is read once per table rather
    ''' than once per cell.
    ''' </summary>
    Private Shared Function columnTypeLookup(ByVal dt As DataTable) As Type()
        Dim tar(dt.Columns.Count - 1) As Type
        For i = 0 To dt.Columns.Count - 1
            tar(i) = dt.Columns(i).DataType
        Next
        Return tar
    End Function

    ''' <summary>
    ''' Keeps Added, Modified and Unchanged rows in their original order and drops only Deleted
    ''' ones.
    ''' </summary>
    Private Shared Function liveRows(ByVal dt As DataTable) As DataRow()
        Dim rows As New List(Of DataRow)
        For Each r As DataRow In dt.Rows
            If r.RowState <> DataRowState.Deleted Then rows.Add(r)
        Next
        Return rows.ToArray
    End Function

End Class
