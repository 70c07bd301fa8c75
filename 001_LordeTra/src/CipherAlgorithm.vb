''' <summary>The algorithms SymmetricCipher can be built for.</summary>
Public Enum CipherAlgorithm As Integer
    DES = 1
    RC2 = 2
    Rijndael = 3
    TripleDES = 4
End Enum
