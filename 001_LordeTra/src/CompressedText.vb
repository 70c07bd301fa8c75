Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text

Public NotInheritable Partial Class CompressedText
    ''' <summary>
    ''' mPlainText and mPackedText hold the same content in two forms, and setting one recomputes
    ''' the other through Compress or Decompress. mPackedText holds only the Base64 body, without
    ''' prefix or suffix.
    ''' </summary>
    Private mPlainText As String = String.Empty
    Private mPackedText As String = String.Empty
    Private mEncoding As Encoding = Encoding.UTF8
    Private mPrefix As String = String.Empty
    Private mSuffix As String = String.Empty
    Private mPassword As String = String.Empty
    ''' <summary>
    ''' True when the packed side was set last. SetPassword uses it to decide which side is the
    ''' source to recompute from.
    ''' </summary>
    Private mFromPacked As Boolean = False
    Private mStreamHolder As Object

    Public Sub New()
    End Sub

    Public Sub New(textEncoding As Encoding)
        mEncoding = textEncoding
    End Sub

    ''' <summary>
    ''' kind picks the source side, and the other side is derived at once, so packed input that
    ''' cannot be decoded makes this constructor throw.
    ''' </summary>
    Public Sub New(textEncoding As Encoding, text As String, kind As TextKind, Optional password As String = "", Optional prefix As String = "", Optional suffix As String = "")
        mEncoding = textEncoding
        mPrefix = prefix
        mSuffix = suffix
        mPassword = password
        Select Case kind
            Case TextKind.Plain
                mPlainText = text
                Compress()
            Case TextKind.Packed
                Dim inner As String = text
                ' Prefix and suffix are removed by length only, without checking what the
                ' characters are. With prefix "[" and suffix "]", "[abc]" gives "abc", while "[]"
                ' is not longer than both together and is kept whole.
                If inner.Length > 0 And inner.Length > mPrefix.Length + mSuffix.Length Then
                    If mPrefix.Length > 0 Then
                        inner = text.Substring(mPrefix.Length, inner.Length - mPrefix.Length)
                    End If
                    If mSuffix.Length > 0 Then
                        inner = inner.Substring(0, inner.Length - mSuffix.Length)
                    End If
                End If
                mPackedText = inner
                mFromPacked = True
                Decompress()
        End Select
    End Sub

    Public Function GetPlainText() As String
        Return mPlainText
    End Function

    Public Sub SetPlainText(value As String)
        mPlainText = value
        mFromPacked = False
        Compress()
    End Sub

    ''' <summary>
    ''' The wrapping is added only around a non-empty body, so an empty packed value comes back
    ''' empty rather than as prefix plus suffix.
    ''' </summary>
    Public Function GetPackedText() As String
        Dim text As String = mPackedText
        If text.Length > 0 Then
            If mPrefix.Length > 0 Then
                text = mPrefix & text
            End If
            If mSuffix.Length > 0 Then
                text &= mSuffix
            End If
        End If
        Return text
    End Function

    ''' <summary>
    ''' This uses the same length-based trimming as the constructor. If Decompress fails, the
    ''' exception propagates and the plain text is left empty.
    ''' </summary>
    Public Sub SetPackedText(value As String)
        Dim inner As String = value
        If inner.Length > 0 And inner.Length > mPrefix.Length + mSuffix.Length Then
            If mPrefix.Length > 0 Then
                inner = value.Substring(mPrefix.Length, inner.Length - mPrefix.Length)
            End If
            If mSuffix.Length > 0 Then
                inner = inner.Substring(0, inner.Length - mSuffix.Length)
            End If
        End If
        mPackedText = inner
        mFromPacked = True
        Decompress()
    End Sub

    Public Function GetEncoding() As Encoding
        Return mEncoding
    End Function

    ''' <summary>
    ''' Neither side is recomputed here. The new encoding takes effect at the next Compress or
    ''' Decompress, and it also changes the derived key and IV.
    ''' </summary>
    Public Sub SetEncoding(value As Encoding)
        mEncoding = value
    End Sub

    ''' <summary>
    ''' This counts the UTF-16 characters of the string, not the encoded bytes.
    ''' </summary>
    Public Function GetPlainLength() As Long
        Return mPlainText.Length
    End Function

    Public Function GetPackedLength() As Long
        Return mPackedText.Length
    End Function

    ''' <summary>
    ''' This is packed Base64 characters per plain character, rounded to two places: 40 packed for
    ''' 100 plain gives 0.4. Short texts can go above 1 because of gzip and Base64 overhead. If
    ''' either side is empty, the result is 0.
    ''' </summary>
    Public Function GetCompressionRatio() As Double
        Dim ratio As Double = 0
        If mPackedText.Length > 0 And mPlainText.Length > 0 Then
            ratio = mPackedText.Length / mPlainText.Length
            ratio = Math.Round(ratio, 2, MidpointRounding.AwayFromZero)
        End If
        Return ratio
    End Function

    Public Function GetPrefix() As String
        Return mPrefix
    End Function

    ''' <summary>
    ''' Only later packing and unpacking use the new value, and text already stored is not trimmed
    ''' again.
    ''' </summary>
    Public Sub SetPrefix(value As String)
        mPrefix = value
    End Sub

    Public Function GetSuffix() As String
        Return mSuffix
    End Function

    Public Sub SetSuffix(value As String)
        mSuffix = value
    End Sub

    Public Function GetPassword() As String
        Return mPassword
    End Function

    ''' <summary>
    ''' A new password recomputes the dependent side from whichever side was set last. If the packed
    ''' text cannot be decrypted and unzipped, Decompress throws and the plain text is left empty.
    ''' </summary>
    Public Sub SetPassword(value As String)
        mPassword = value
        If mFromPacked Then
            If mPackedText.Length > 0 Then
                Decompress()
            Else
                mPlainText = String.Empty
            End If
        ElseIf mPlainText.Length > 0 Then
            Compress()
        Else
            mPackedText = String.Empty
        End If
    End Sub

    Private Function GetStreamHolder() As Object
        Return mStreamHolder
    End Function

    Private Sub SetStreamHolder(value As Object)
        mStreamHolder = value
    End Sub

    ''' <summary>
    ''' A stream shared by all instances, which Compress closes after its own. No code in the files
    ''' sets it, so it stays Nothing.
    ''' </summary>
    Private Shared mSharedStream As Object

    Private Shared Function GetSharedStream() As Object
        Return mSharedStream
    End Function

    ''' <summary>
    ''' The steps are: encode with mEncoding, gzip, encrypt when a password is set, then Base64. The
    ''' result is written to mPackedText in Finally, so any failure before the Base64 step leaves
    ''' the packed side empty.
    ''' </summary>
    Private Sub Compress()
        If mPlainText.Length = 0 Then
            mPackedText = String.Empty
            Return
        End If
        Dim result As String = String.Empty
        Try
            Dim zip As GZipStream
            Dim ms As MemoryStream
            Dim data As Byte() = mEncoding.GetBytes(mPlainText)
            ms = New MemoryStream()
            zip = New GZipStream(ms, CompressionMode.Compress)
            zip.Write(data, 0, data.Length)
            ' Closing the GZipStream writes the gzip trailer into ms. ToArray still returns the
            ' bytes after the memory stream has been closed along with the gzip stream.
            zip.Close()
            Dim packed As Byte()
            If mPassword.Length > 0 Then
                ' If Encrypt returns Nothing, the Base64 conversion throws. That exception is
                ' caught, and the packed text ends up empty.
                packed = Encrypt(ms.ToArray())
            Else
                packed = ms.ToArray()
            End If
            result = Convert.ToBase64String(packed)
            Return
        Catch ex As Exception
            Return
        Finally
            CallByName(GetStreamHolder(), StringTable.GetString(-1894255477), CallType.Method)
            CallByName(GetStreamHolder(), StringTable.GetString(-1894255361), CallType.Method)
            SetStreamHolder(Nothing)
            CallByName(GetSharedStream(), StringTable.GetString(-1894255477), CallType.Method)
            CallByName(GetSharedStream(), StringTable.GetString(-1894255361), CallType.Method)
            mPackedText = result
        End Try
    End Sub

    ''' <summary>
    ''' This reverses Compress: Base64, optional decrypt, gunzip, then decode. Unlike Compress, it
    ''' rethrows errors, but Finally still assigns the empty result to mPlainText first.
    ''' </summary>
    Private Sub Decompress()
        If mPackedText.Length = 0 Then
            mPlainText = String.Empty
            Return
        End If
        Dim result As String = String.Empty
        Try
            Dim size As Integer
            Dim zip As GZipStream
            Dim ms As MemoryStream
            Dim sizeBytes As Byte(), buffer As Byte(), data As Byte()
            If mPassword.Length > 0 Then
                data = Decrypt(Convert.FromBase64String(mPackedText))
            Else
                data = Convert.FromBase64String(mPackedText)
            End If
            ms = New MemoryStream(data)
            zip = New GZipStream(ms, CompressionMode.Decompress)
            ' The last four bytes of a gzip stream hold the uncompressed length, least significant
            ' byte first, and they size the output buffer. For 1000 original bytes they are E8 03
            ' 00 00, which gives 1000.
            sizeBytes = New Byte(3) {}
            ms.Position = ms.Length - 4L
            ms.Read(sizeBytes, 0, 4)
            size = BitConverter.ToInt32(sizeBytes, 0)
            ' Rewinds so that the GZipStream starts reading from the gzip header.
            ms.Position = 0L
            buffer = New Byte(size - 1) {}
            zip.Read(buffer, 0, size)
            ' The encoding must be the one used when packing, or the bytes decode to different
            ' text.
            result = mEncoding.GetString(buffer)
            zip.Dispose()
            zip = Nothing
            ms.Dispose()
            ms = Nothing
            Return
        Catch ex As Exception
            Throw
        Finally
            mPlainText = result
        End Try
    End Sub

    ''' <summary>
    ''' Uses AES with a 256-bit key and the default 128-bit block, mode and padding. Key and IV both
    ''' come from the password alone, so the same password and input always give the same output.
    ''' Any failure returns Nothing.
    ''' </summary>
    Private Function Encrypt(data As Byte()) As Byte()
        Dim result As Byte()
        Try
            Dim cs As CryptoStream
            Dim aes As RijndaelManaged = New RijndaelManaged()
            aes.KeySize = 256
            aes.Key = GetKey()
            aes.IV = GetIV()
            Dim ms As MemoryStream = New MemoryStream()
            cs = New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
            cs.Write(data, 0, data.Length)
            cs.FlushFinalBlock()
            result = ms.ToArray()
            cs.Close()
            ms.Close()
            cs.Dispose()
            ms.Dispose()
        Catch ex As Exception
            result = Nothing
        End Try
        Return result
    End Function

    Private Function Decrypt(data As Byte()) As Byte()
        Dim result As Byte()
        Try
            Dim cs As CryptoStream
            Dim count As Integer
            Dim aes As RijndaelManaged = New RijndaelManaged()
            aes.KeySize = 256
            aes.Key = GetKey()
            aes.IV = GetIV()
            Dim ms As MemoryStream = New MemoryStream(data)
            cs = New CryptoStream(ms, aes.CreateDecryptor(), CryptoStreamMode.Read)
            ' Padded ciphertext is never shorter than its plaintext, so data.Length plus one (from
            ' VB's upper-bound array size) is enough. The copy below trims the buffer to the bytes
            ' actually read.
            Dim buffer As Byte() = New Byte(data.Length) {}
            count = cs.Read(buffer, 0, data.Length)
            aes = Nothing
            cs.Close()
            ms.Close()
            cs.Dispose()
            ms.Dispose()
            cs = Nothing
            ms = Nothing
            result = New Byte(count - 1) {}
            Array.Copy(buffer, result, count)
        Catch ex As Exception
            ' A Nothing result makes Decompress throw when it builds a MemoryStream from it.
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The key is the SHA-256 of the password followed by the Base64 of the password's SHA-256,
    ''' with all bytes taken through mEncoding. This gives the 32 bytes a 256-bit key needs.
    ''' </summary>
    Private Function GetKey() As Byte()
        Dim hashText As String, keyText As String
        Dim key As Byte()
        Dim sha As SHA256Managed = New SHA256Managed()
        hashText = Convert.ToBase64String(sha.ComputeHash(mEncoding.GetBytes(mPassword)))
        keyText = GetPassword() & hashText
        key = sha.ComputeHash(mEncoding.GetBytes(keyText))
        sha = Nothing
        Return key
    End Function

    ''' <summary>
    ''' Uses the same scheme as GetKey but with MD5, whose 16-byte output matches the AES block size
    ''' required for the IV.
    ''' </summary>
    Private Function GetIV() As Byte()
        Dim hashText As String, ivText As String
        Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
        hashText = Convert.ToBase64String(md5.ComputeHash(mEncoding.GetBytes(mPassword)))
        ivText = GetPassword() & hashText
        Dim iv As Byte() = md5.ComputeHash(mEncoding.GetBytes(ivText))
        md5 = Nothing
        Return iv
    End Function
End Class
