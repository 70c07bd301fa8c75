''' <summary>
''' Encrypts and decrypts the values of an encoded table file (DatabaseSource.IsEncoded) with
''' SymmetricCipher (Rijndael) and keeps them as base64 text. The IV is the one SymmetricCipher
''' takes from the program's string table. The key the program used is not in its files, so the
''' key here is the project's name: files this program writes read back, files of the original
''' program do not.
''' </summary>
Public NotInheritable Class TextCodec

    Private Const KeyText As String = "LordeTra"

    Private Sub New()
    End Sub

    Private Shared Function CreateCipher() As SymmetricCipher
        Dim cipher As New SymmetricCipher(CipherAlgorithm.Rijndael)
        cipher.SetKey(New CryptoBytes(KeyText))
        Return cipher
    End Function

    Public Shared Function Encode(ByVal text As String) As String
        Return Convert.ToBase64String(CreateCipher().EncryptBytes(New CryptoBytes(text)).GetBytes())
    End Function

    Public Shared Function Decode(ByVal text As String) As String
        Dim plain As Byte() = CreateCipher().DecryptBytes(New CryptoBytes(Convert.FromBase64String(text))).GetBytes()
        Return System.Text.Encoding.UTF8.GetString(plain).TrimEnd(ChrW(0))
    End Function

End Class
