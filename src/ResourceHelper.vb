' Opens a text reader on a resource embedded in the running assembly, found under the assembly
' name, a dot, then resName.
Imports System
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.IO

Public Class ResourceHelper

    Protected Shared Function OpenEmbeddedResourceReader(ByVal resName As String) As TextReader
        Dim asm As Assembly = Assembly.GetExecutingAssembly
        ' An unknown name gives a null stream, and the StreamReader constructor then throws.
        Dim s As Stream = asm.GetManifestResourceStream(asm.GetName.Name & "." & resName)
        Return New StreamReader(s)
    End Function
End Class
