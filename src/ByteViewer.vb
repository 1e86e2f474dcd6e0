Imports System.ComponentModel.Design
Imports System.IO

''' <summary>
''' Stand-in for System.ComponentModel.Design.ByteViewer, whose members all throw
''' NotImplementedException in Mono's System.Design. Being in the Replay namespace, it is the
''' ByteViewer that ByteViewerUserControl binds to. It has the members that control calls and
''' shows the bytes in a read-only text box as a hex dump, ANSI text or Unicode text; Auto picks
''' Unicode after a UTF-16 byte order mark, ANSI when every byte is printable, else the hex dump.
''' </summary>
Public Class ByteViewer
    Inherits Panel

    Private ReadOnly _textBox As New TextBox
    Private _bytes() As Byte
    Private _mode As DisplayMode = DisplayMode.Hexdump

    Public Sub New()
        _textBox.Multiline = True
        _textBox.ReadOnly = True
        _textBox.WordWrap = False
        _textBox.ScrollBars = ScrollBars.Both
        _textBox.Font = New Font(FontFamily.GenericMonospace, 9)
        _textBox.Dock = DockStyle.Fill
        Controls.Add(_textBox)
    End Sub

    Public Function GetBytes() As Byte()
        Return _bytes
    End Function

    ''' <summary>The mode chosen; Auto stays Auto whatever it shows.</summary>
    Public Function GetDisplayMode() As DisplayMode
        Return _mode
    End Function

    ''' <summary>Nothing blanks the display.</summary>
    Public Sub SetBytes(ByVal bytes() As Byte)
        _bytes = bytes
        ShowBytes()
    End Sub

    Public Sub SetFile(ByVal path As String)
        SetBytes(File.ReadAllBytes(path))
    End Sub

    Public Sub SetDisplayMode(ByVal mode As DisplayMode)
        If Not [Enum].IsDefined(GetType(DisplayMode), mode) Then
            Throw New System.ComponentModel.InvalidEnumArgumentException("mode", mode, GetType(DisplayMode))
        End If
        _mode = mode
        ShowBytes()
    End Sub

    ''' <summary>Writes the bytes shown; with none, no file is written.</summary>
    Public Sub SaveToFile(ByVal path As String)
        If _bytes IsNot Nothing Then
            File.WriteAllBytes(path, _bytes)
        End If
    End Sub

    Private Sub ShowBytes()
        If _bytes Is Nothing Then
            _textBox.Text = ""
            Return
        End If
        Select Case ShownMode()
            Case DisplayMode.Ansi
                _textBox.Text = System.Text.Encoding.Default.GetString(_bytes).Replace(ChrW(0), " "c)
            Case DisplayMode.Unicode
                _textBox.Text = System.Text.Encoding.Unicode.GetString(_bytes).Replace(ChrW(0), " "c)
            Case Else
                _textBox.Text = HexDump(_bytes)
        End Select
    End Sub

    Private Function ShownMode() As DisplayMode
        If _mode <> DisplayMode.Auto Then Return _mode
        If _bytes.Length >= 2 AndAlso _bytes(0) = &HFF AndAlso _bytes(1) = &HFE Then Return DisplayMode.Unicode
        For Each b As Byte In _bytes
            If b < 32 AndAlso b <> 9 AndAlso b <> 10 AndAlso b <> 13 Then Return DisplayMode.Hexdump
        Next
        Return DisplayMode.Ansi
    End Function

    ''' <summary>16 bytes a line: the offset, the bytes in hex, then the printable ones.</summary>
    Private Shared Function HexDump(ByVal bytes() As Byte) As String
        Dim sb As New System.Text.StringBuilder
        For offset As Integer = 0 To bytes.Length - 1 Step 16
            Dim hex As New System.Text.StringBuilder
            Dim chars As New System.Text.StringBuilder
            For i As Integer = offset To Math.Min(offset + 15, bytes.Length - 1)
                hex.Append(bytes(i).ToString("X2")).Append(" "c)
                chars.Append(If(bytes(i) >= 32 AndAlso bytes(i) < 127, ChrW(bytes(i)), "."c))
            Next
            sb.Append(offset.ToString("X8")).Append("  ").Append(hex.ToString.PadRight(48)).Append(" ").Append(chars).Append(vbCrLf)
        Next
        Return sb.ToString
    End Function
End Class
