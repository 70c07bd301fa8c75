Option Explicit On

Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Per-field encryption of TAB files (DB.UseEncryption). Each field is encrypted on its own with
''' a key made from CyviTia.encryptkey and a fresh IV, and stored as Base64 text, so the
''' length prefix TabWrite puts before it counts plain characters. DeCryptit undoes Encryptit.
''' </summary>
Friend NotInheritable Class Encrypt

    Private Shared _Key As Byte() = Nothing

    Private Sub New()
    End Sub

    Private Shared Function Key() As Byte()
        If _Key Is Nothing Then
            Using sha As New SHA256Managed()
                _Key = sha.ComputeHash(Encoding.UTF8.GetBytes(CyviTia.encryptkey))
            End Using
        End If
        Return _Key
    End Function

    ''' <summary>
    ''' Returns the Base64 text of the IV followed by the encrypted UTF-8 bytes of Text.
    ''' </summary>
    Friend Shared Function Encryptit(ByVal Text As String) As String
        If Text Is Nothing Then Text = ""
        Using alg As New RijndaelManaged()
            alg.Key = Key()
            alg.GenerateIV()
            Dim plain As Byte() = Encoding.UTF8.GetBytes(Text)
            Using enc As ICryptoTransform = alg.CreateEncryptor()
                Dim cipher As Byte() = enc.TransformFinalBlock(plain, 0, plain.Length)
                Dim all(alg.IV.Length + cipher.Length - 1) As Byte
                alg.IV.CopyTo(all, 0)
                cipher.CopyTo(all, alg.IV.Length)
                Return Convert.ToBase64String(all)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Turns the text Encryptit made back into the field's value.
    ''' </summary>
    Friend Shared Function DeCryptit(ByVal Text As String) As String
        If Text Is Nothing OrElse Text = "" Then Return ""
        Dim all As Byte() = Convert.FromBase64String(Text)
        Using alg As New RijndaelManaged()
            alg.Key = Key()
            Dim iv(alg.BlockSize \ 8 - 1) As Byte
            Array.Copy(all, iv, iv.Length)
            alg.IV = iv
            Using dec As ICryptoTransform = alg.CreateDecryptor()
                Dim plain As Byte() = dec.TransformFinalBlock(all, iv.Length, all.Length - iv.Length)
                Return Encoding.UTF8.GetString(plain)
            End Using
        End Using
    End Function

End Class
