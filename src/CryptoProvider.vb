''' <summary>
''' Names four ciphers, AES, DES, TripleDES and RC2, valued 0 to 3.
''' </summary>
Public Enum CryptoProvider
    AES
    DES
    TripleDES
    RC2
End Enum
