''' <summary>
''' Lists the two compression settings, None and Zlib, valued 0 and 1.
''' </summary>
Public Enum CompressionMethod
    None
    Zlib
End Enum
